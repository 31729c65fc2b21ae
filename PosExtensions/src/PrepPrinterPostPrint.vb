' Sends the post-print command configured for one remote prep printer to that printer. The command
' is read from that printer's registry key, turned from comma-separated character codes into a
' string, and prefixed with two fixed control sequences before being sent as a single print job.
' Any failure is written to the error log and not rethrown.
Imports Microsoft.VisualBasic

Public Class PrepPrinterPostPrint
    Public Shared Sub PrepPrinterPostPrintCommand(RemotePrinterId As Integer)
        Try
            Dim PostPrintCommand As String
            Dim CommandArray As String()
            Dim i As Integer
            Dim PostPrintCommandBasic As String = String.Empty
            Dim StringFromCommandCode As String = String.Empty

            PostPrintCommand = SettingsHelpers.RegistryHelpers.RegRead("Peripherals\RemotePrinter" & RemotePrinterId.ToString(), "PostPrintCommand")

            ' No setting, or a blank one, means nothing is sent.
            If Len(Trim(PostPrintCommand)) = 0 Then
                Exit Sub
            End If

            ' Each comma-separated entry must be an integer. For example, "1,2" yields the
            ' characters with codes 1 and 2. A non-numeric entry makes CInt throw, and the catch
            ' below logs it.
            CommandArray = Split(PostPrintCommand, ",")
            For i = LBound(CommandArray) To UBound(CommandArray)
                PostPrintCommandBasic += ChrW(CInt(CommandArray(i)))
            Next i

            'reset printer ESC 0x3D 0x01
            StringFromCommandCode = ChrW(27) & "=" & ChrW(1)
            'reset font ESC 0x21 0x00
            StringFromCommandCode = StringFromCommandCode & ChrW(27) & "!" & ChrW(0)
            'add the command codes
            StringFromCommandCode += PostPrintCommandBasic.ToString()

            Dim PrepPrinterProcessPrintJob = New _printJob()
            PrepPrinterProcessPrintJob.SendPrintJob(PrepPrinterHelpers.PrepPrinterName(RemotePrinterId), StringFromCommandCode, "Post Print Command", False, RemotePrinterId, True)
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "PrepPrinterPostPrintCommand")
        End Try
    End Sub
End Class
