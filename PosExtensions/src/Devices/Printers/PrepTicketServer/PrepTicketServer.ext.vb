' Turns a dot-separated list of hex numbers into text, one character for each number.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Namespace Devices.Printers.PrepTicketServer
    Partial Public Class PrepTicketServer
        ''' <summary>
        ''' Each piece is read as hex and divided by 11 to give a character code, e.g. "16.21" gives
        ''' codes 2 and 3.
        ''' </summary>
        Private Shared Function Dec(ByVal strdata As String) As String
            Try
                ' Nothing input returns empty text.
                If strdata Is Nothing Then Return String.Empty
                Dim tmpArray() As String
                tmpArray = Split(strdata, ".")

                Dim CleanString As String
                ' Starting from Nothing works because VB concatenation treats Nothing as empty
                ' text.
                CleanString = Nothing

                For ctmp = LBound(tmpArray) To UBound(tmpArray)
                    CleanString = CleanString & ChrW(CInt("&h" & tmpArray(ctmp)) / 11)
                Next
                Return CleanString
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                ' On failure, such as a piece that is not hex, the input is returned unchanged.
                Return strdata
            End Try
        End Function
    End Class
End Namespace
