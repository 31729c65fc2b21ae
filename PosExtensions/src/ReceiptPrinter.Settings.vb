' Reads printer settings for the receipt code, mostly string values under Peripherals registry
' keys through RegistryHelpers.RegRead, plus one database lookup for call-center prep printers.
' The values become printer names, on/off flags, copy counts, a fixed line width and ePrinterMode
' choices. The mode, flag and copy readers map unrecognized values to POSBOX, False or 0. Every
' function logs an exception through ErrorLog and returns a default. The formatting helpers in the
' other part of ReceiptPrinter call ReceiptPrinterMode and ReceiptLineLength each time they build
' a fragment.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Partial Public Class ReceiptPrinter


    Public Shared Function GetReceiptPrinterName(Optional printerId As Integer = 1) As String

        Try
            ' Id 1 reads PrinterName; any other id, including 0 or 3, reads Printer2Name.
            Return RegistryHelpers.RegRead("Peripherals\ReceiptPrinter", If(printerId = 1, "PrinterName", "Printer2Name"))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try

    End Function

    Public Shared Function PrepPrinterMode(printerId As Integer) As Enums.ePrinterMode

        Try

            Dim printerMode As String = String.Empty
            ' Each prep printer has its own key, so id 2 reads Peripherals\RemotePrinter2. The
            ' numeric codes 0, 1 and 2 differ from the "2"/"3" strings ReceiptPrinterMode uses.
            ' Non-numeric text and other numbers give POSBOX.
            printerMode = RegistryHelpers.RegRead("Peripherals\RemotePrinter" & printerId, "PrinterType")
            If IsNumeric(printerMode) = True Then

                Select Case CInt(printerMode)
                    Case Is = 0
                        Return Enums.ePrinterMode.PRINTER_MODE_POSBOX
                    Case Is = 1
                        Return Enums.ePrinterMode.PRINTER_MODE_EPSON_MT
                    Case Is = 2
                        Return Enums.ePrinterMode.PRINTER_MODE_EPSON_FROG

                End Select
            End If
            Return Enums.ePrinterMode.PRINTER_MODE_POSBOX
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Enums.ePrinterMode.PRINTER_MODE_POSBOX
        End Try

    End Function

    Public Shared Function PrepPrinterModeCallCenter(printerId As Integer) As Enums.ePrinterMode

        Try

            Using db As New AppDBContext()
                Dim printerMode As Integer
                Dim iid = printerId
                ' DefaultIfEmpty(0) makes a missing printer row read as 0. The Select maps 0, like
                ' any value other than 1 or 2, to POSBOX.
                printerMode = (From x In db.CallCenterPrepPrinters
                               Where x.PrinterId = iid).Select(Function(x) x.PrinterMode).DefaultIfEmpty(0).FirstOrDefault

                Select Case CInt(printerMode)
                    Case 1
                        Return Enums.ePrinterMode.PRINTER_MODE_EPSON_MT
                    Case 2
                        Return Enums.ePrinterMode.PRINTER_MODE_EPSON_FROG
                    Case Else
                        Return Enums.ePrinterMode.PRINTER_MODE_POSBOX
                End Select

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Enums.ePrinterMode.PRINTER_MODE_POSBOX
        End Try

    End Function

    ''' <summary>
    ''' Fixed width of 44 characters. PrintTotals pads its lines to this width, and SingleUnderline
    ''' draws one character more.
    ''' </summary>
    Public Shared Function ReceiptLineLength() As Integer

        Try

            Return 44

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 41
        End Try

    End Function

    Public Shared Function ReceiptPrinterMode() As Enums.ePrinterMode

        Try

            Dim printerMode As String = String.Empty
            printerMode = RegistryHelpers.RegRead("Peripherals\ReceiptPrinter", "PrinterType")
            ' Compares the raw string, so "2" is MT and "3" is FROG. Everything else, including
            ' "0", "1", an empty value or " 2", gives POSBOX.
            If printerMode = "2" Then
                Return Enums.ePrinterMode.PRINTER_MODE_EPSON_MT
            ElseIf printerMode = "3" Then
                Return Enums.ePrinterMode.PRINTER_MODE_EPSON_FROG
            End If
            Return Enums.ePrinterMode.PRINTER_MODE_POSBOX

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Enums.ePrinterMode.PRINTER_MODE_POSBOX
        End Try

    End Function

    Public Shared Function SeparateLineFeedCut() As Boolean

        Try
            ' True only for exactly "1"; values such as "true" or "01" give False.
            Return RegistryHelpers.RegRead("Peripherals\ReceiptPrinter", "SeparateLineFeedCut") = "1"
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Shared Function ReceiptPrinter2Enabled() As Boolean

        Try
            ' Same exact-"1" rule as SeparateLineFeedCut.
            Return RegistryHelpers.RegRead("Peripherals\ReceiptPrinter", "ReceiptPrinter2Enabled") = "1"
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Shared Function ReceiptPrinterCopies(receiptPrinterId As Integer) As Integer

        Try
            Dim regString As String = String.Empty
            ' Printer id 1 reads the ReceiptPrinter key; any other id reads ReceiptPrinter2.
            If receiptPrinterId = 1 Then
                regString = RegistryHelpers.RegRead("Peripherals\ReceiptPrinter", "PrintCopies")
            Else
                regString = RegistryHelpers.RegRead("Peripherals\ReceiptPrinter2", "PrintCopies")
            End If
            ' IsNumeric accepts decimals, and CInt rounds half to even: "2.5" gives 2 and "3.7"
            ' gives 4. Negative or non-numeric values give 0.
            If IsNumeric(regString) = True AndAlso CInt(regString) >= 0 Then

                Return CInt(regString)
            End If
            Return 0
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    Private Shared Function GetReceiptPrinter2Name() As String

        Try
            Dim printerMode As String = String.Empty
            ' Upper-cases the stored name, whereas GetReceiptPrinterName(2) returns the same value
            ' unchanged.
            printerMode = UCase(RegistryHelpers.RegRead("Peripherals\ReceiptPrinter", "Printer2Name"))
            Return printerMode
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try

    End Function

End Class
