' Supplies ready-made template fragments embedded in the assembly, using the same scheme as
' DefaultTemplate. The SnippetType picks a manifest resource name, the resource is read line by
' line, and errors are logged and returned as an empty string. CleanLine is a separate helper that
' strips line breaks from one template line.
Imports System.IO
Imports System.Reflection

Partial Public Class ReceiptTemplate
#Region " Constants and Properties "
    Public Enum SnippetType
        AgeVerification
        CashPaymentDiscount
        CreditCardPaymentSurcharge
        CustomerAccountSignatureLines
        CustomerInformation
        GratuitySuggestionsBasedOnSubtotal
        GratuitySuggestionsBasedOnTotal
        GratuitySuggestionsBasedOnTotalBeforeDiscounts
        SplitEven
        TextCentered
        TextTwoColumns
        Totals
    End Enum
#End Region

    Public Shared Function Snippet(ByVal snippetType As SnippetType) As String
        Try
            Dim result As String = String.Empty
            Dim resourcePath As String = String.Empty
            Dim a As Assembly = Assembly.GetExecutingAssembly()
            ' Each enum member has its own Case. A member added without one leaves resourcePath
            ' unset, the stream lookup finds no resource, and the call ends in the Catch with an
            ' empty result.
            Select Case snippetType
                Case SnippetType.AgeVerification : resourcePath = "PosExtensions.AgeVerification.txt"
                Case SnippetType.CashPaymentDiscount : resourcePath = "PosExtensions.CashPaymentDiscount.txt"
                Case SnippetType.CreditCardPaymentSurcharge : resourcePath = "PosExtensions.CreditCardPaymentSurcharge.txt"
                Case SnippetType.CustomerAccountSignatureLines : resourcePath = "PosExtensions.CustomerAccountSignatureLines.txt"
                Case SnippetType.CustomerInformation : resourcePath = "PosExtensions.CustomerInformation.txt"
                Case SnippetType.GratuitySuggestionsBasedOnSubtotal : resourcePath = "PosExtensions.GratuitySuggestionsBasedOnSubtotal.txt"
                Case SnippetType.GratuitySuggestionsBasedOnTotal : resourcePath = "PosExtensions.GratuitySuggestionsBasedOnTotal.txt"
                Case SnippetType.GratuitySuggestionsBasedOnTotalBeforeDiscounts : resourcePath = "PosExtensions.GratuitySuggestionsBasedOnTotalBeforeDiscounts.txt"
                Case SnippetType.SplitEven : resourcePath = "PosExtensions.SplitEven.txt"
                Case SnippetType.TextCentered : resourcePath = "PosExtensions.TextCentered.txt"
                Case SnippetType.TextTwoColumns : resourcePath = "PosExtensions.TextTwoColumns.txt"
                Case SnippetType.Totals : resourcePath = "PosExtensions.Totals.txt"
            End Select

            Using s As Stream = a.GetManifestResourceStream(resourcePath)
                Dim sr As New StreamReader(s)
                While sr.Peek >= 0
                    ' Every line, including the last, gets vbNewLine appended, so snippet text
                    ' always ends with a line break and can be spliced between template lines as a
                    ' whole block.
                    result = result & sr.ReadLine & vbNewLine
                End While
                sr.Close()
                Return result
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "Snippet", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\ReceiptTemplates\ReceiptTemplate.Snippets.vb", 65)
            Return String.Empty
        End Try
    End Function

    Private Function CleanLine(ByVal line As String) As String
        Try
            ' CRLF pairs are removed first, then any lone CR, and a bare LF is left in place. A
            ' Nothing line throws here, and the Catch returns it unchanged.
            Return line.Replace(vbNewLine, "").Replace(vbCr, "")
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CleanLine", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\ReceiptTemplates\ReceiptTemplate.CleanLine.vb", 8)
            Return line
        End Try
    End Function

End Class
