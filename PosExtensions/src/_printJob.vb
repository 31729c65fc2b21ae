Imports System.Runtime.InteropServices
Imports SettingsHelpers

''' <summary>
''' Sends a print job as raw bytes to a Windows printer by name, ESC/POS commands included, through
''' the spooler (winspool.drv). Where there is no Windows spooler the printer stand-in
''' (stubs/Printers) takes the job and writes it as text.
''' </summary>
Public Class _printJob

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Class DOCINFO
        <MarshalAs(UnmanagedType.LPWStr)> Public pDocName As String
        <MarshalAs(UnmanagedType.LPWStr)> Public pOutputFile As String
        <MarshalAs(UnmanagedType.LPWStr)> Public pDataType As String
    End Class

    <DllImport("winspool.drv", EntryPoint:="OpenPrinterW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function OpenPrinter(printerName As String, ByRef printerHandle As IntPtr, printerDefaults As IntPtr) As Boolean
    End Function

    <DllImport("winspool.drv", SetLastError:=True)>
    Private Shared Function ClosePrinter(printerHandle As IntPtr) As Boolean
    End Function

    <DllImport("winspool.drv", EntryPoint:="StartDocPrinterW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function StartDocPrinter(printerHandle As IntPtr, level As Integer, <[In]> docInfo As DOCINFO) As Boolean
    End Function

    <DllImport("winspool.drv", SetLastError:=True)>
    Private Shared Function EndDocPrinter(printerHandle As IntPtr) As Boolean
    End Function

    <DllImport("winspool.drv", SetLastError:=True)>
    Private Shared Function StartPagePrinter(printerHandle As IntPtr) As Boolean
    End Function

    <DllImport("winspool.drv", SetLastError:=True)>
    Private Shared Function EndPagePrinter(printerHandle As IntPtr) As Boolean
    End Function

    <DllImport("winspool.drv", SetLastError:=True)>
    Private Shared Function WritePrinter(printerHandle As IntPtr, bytes As Byte(), count As Integer, ByRef written As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Each character goes out as one byte (Latin-1), so printer command codes such as ChrW(27)
    ''' reach the printer unchanged. True when the spooler took every byte.
    ''' </summary>
    Public Function SendPrintJob(printerName As String, printText As String, documentName As String, openCashDrawer As Boolean, printerId As Integer, commandsOnly As Boolean) As Boolean
        Dim printerHandle As IntPtr = IntPtr.Zero
        Try
            If Not OperatingSystem.IsWindows() Then Return Printers.Spooler.Print(printerName, printerId, documentName, printText, commandsOnly)
            Dim bytes As Byte() = System.Text.Encoding.Latin1.GetBytes(If(printText, String.Empty))
            If Not OpenPrinter(printerName, printerHandle, IntPtr.Zero) Then Return False

            Dim written As Integer = 0
            If StartDocPrinter(printerHandle, 1, New DOCINFO With {.pDocName = documentName, .pDataType = "RAW"}) Then
                If StartPagePrinter(printerHandle) Then
                    WritePrinter(printerHandle, bytes, bytes.Length, written)
                    EndPagePrinter(printerHandle)
                End If
                EndDocPrinter(printerHandle)
            End If
            Return written = bytes.Length
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SendPrintJob")
            Return False
        Finally
            If printerHandle <> IntPtr.Zero Then ClosePrinter(printerHandle)
        End Try
    End Function

End Class
