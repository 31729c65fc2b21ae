' Holds the string helpers shared by ticket building: cleaning name and address text, and reading
' a printer's flag in a routing string.
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Namespace Devices.Printers.PrepTicketServer
    Partial Public Class PrepTicketServer
        Public Shared Function CleanNameAddress(ByVal tmpStr As String) As String
            Try
                ' e.g. "O'Neil #5" becomes "O`Neil  5"; Nothing input throws and returns empty
                ' text.
                Return tmpStr.Replace("#", " ").Replace("@", " ").Replace("'", "`")
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

        Public Shared Function PrinterStringFindPrinter(ByVal printerId As Integer, ByVal prepPrinterString As String) As Boolean
            Try
                ' Mid is 1-based, so with "010" printer 2 is True; a position past the end gives
                ' empty text and False.
                Return Mid(prepPrinterString, printerId, 1) = "1"
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function
    End Class
End Namespace
