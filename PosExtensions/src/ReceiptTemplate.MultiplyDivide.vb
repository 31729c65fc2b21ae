' Evaluates a <Multiply ...> template tag against a Ticket. MultiplyParseToken cuts the tag out of
' a template line, MultiplyTokenName reads the ticket amount named after Value=, and
' MultiplyAmount reads the factor after Amount=. Multiply combines these into formatted text. Each
' helper catches its own exceptions, logs them and returns a fallback, so a malformed tag yields a
' default value instead of an error.
Imports LormeTia
Imports Microsoft.VisualBasic

Partial Public Class ReceiptTemplate

    ''' <summary>
    ''' Example: a line containing Value=Subtotal Amount=0.15c with a ticket Subtotal of 20 gives
    ''' the factor 0.15 with the currency flag set, so 3 is formatted by FormatCurrency. Without the
    ''' trailing c the output would be FormatNumber's "3.00".
    ''' </summary>
    Private Function Multiply(ByVal line As String, ByVal order As Ticket) As String
        Try
            Dim value As String
            Dim result As String = MultiplyAmount(line, "1")
            Dim appendCurrencySymbol As Boolean = result.EndsWith("c")
            result = result.Replace("c", "")
            ' The c marker is stripped before this check, and a missing or unparsable factor falls
            ' back to 1, so the ticket amount passes through unchanged.
            If Not IsNumeric(result) Then result = "1"
            ' Token names match without regard to case, and any name other than the three below
            ' yields 0.00. A line with no Value= uses the default name, Total.
            Select Case MultiplyTokenName(line, "Total").ToLower
                Case "balancedue" : value = CStr(CDbl(result) * order.BalanceDue)
                Case "subtotal" : value = CStr(CDbl(result) * order.Subtotal)
                Case "total" : value = CStr(CDbl(result) * order.Total)
                Case Else : value = "0.00"
            End Select
            Return If(appendCurrencySymbol, FormatCurrency(CDbl(value)), FormatNumber(CDbl(value), 2))
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "Multiply", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\ReceiptTemplates\ReceiptTemplate.MultiplyDivide.vb", 33)
            Return "0.00"
        End Try
    End Function

    Private Function MultiplyAmount(ByVal line As String, ByVal defaultValue As String) As String
        Try
            If (line Is Nothing) Then Return defaultValue
            Dim prefix As String = "Amount"
            Dim index As Integer = line.IndexOf(prefix & "=")
            Dim idxEqualSign As Integer = index + Len(prefix)
            ' A line without Amount= returns the default, which Multiply passes as "1".
            If ((index < 0) OrElse (line(idxEqualSign) <> "=")) Then Return defaultValue
            Dim result As String = String.Empty

            For i As Integer = idxEqualSign + 1 To Len(line) - 1
                ' Collects digits, dots and the letter c up to the first other character, so
                ' Amount=0.15c> yields "0.15c" while Amount=x yields an empty string.
                If (Not (IsNumeric(line(i)) Or line(i) = "." Or line(i) = "c")) Then Exit For
                result &= line(i).ToString
            Next

            Return result
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "MultiplyAmount", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\ReceiptTemplates\ReceiptTemplate.MultiplyDivide.vb", 64)
            Return defaultValue
        End Try
    End Function

    Private Function MultiplyTokenName(ByVal line As String, ByVal defaultValue As String) As String
        Try
            If (line Is Nothing) Then Return defaultValue
            Dim prefix As String = "Value"
            Dim index As Integer = line.IndexOf(prefix & "=")
            Dim idxEqualSign As Integer = index + Len(prefix)
            If ((index < 0) OrElse (line(idxEqualSign) <> "=")) Then Return defaultValue
            Dim result As String = String.Empty

            For i As Integer = idxEqualSign + 1 To Len(line) - 1
                ' The name ends only at a space or carriage return, so Value=Total> keeps the >
                ' and matches no case in Multiply.
                If (line(i) = " " OrElse line(i) = vbNewLine OrElse line(i) = vbCr) Then Exit For
                result &= line(i).ToString
            Next

            Return result
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "MultiplyTokenName", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\ReceiptTemplates\ReceiptTemplate.MultiplyDivide.vb", 94)
            Return ""
        End Try
    End Function

    Private Function MultiplyParseToken(ByVal line As String) As String
        Try
            Dim index As Integer = line.IndexOf("<Multiply ")
            Dim result As String = String.Empty

            ' Copies from the tag start through the first >, inclusive. If the position reaches
            ' 1000 first, a > is appended and copying stops. A line without "<Multiply " leaves
            ' index at -1, the first character read throws, and the Catch returns an empty string.
            For i As Integer = index To Len(line) - 1
                If line(i) <> ">" AndAlso i < 1000 Then
                    result &= line(i).ToString
                Else
                    result &= ">"
                    Exit For
                End If
            Next

            Return result
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "MultiplyParseToken", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\ReceiptTemplates\ReceiptTemplate.MultiplyDivide.vb", 118)
            Return ""
        End Try
    End Function
End Class
