' Looks up a prep printer's device setting by id and returns either its type or its display name,
' with a fallback value when the id is not configured.
Imports LormeTia
Imports SettingsHelpers

Namespace Devices.Printers.PrepTicketServer
    Partial Public Class PrepTicketServer
        ''' <summary>
        ''' Maps the setting to 0 for the Standard type and 1 for any other; an unknown id yields
        ''' type 0 from DefaultIfEmpty, which then goes through the same Select.
        ''' </summary>
        Private Shared Function GetPrinterType(prepPrinterId As Integer, prepPrinterSettings As PrepPrinterSettings) As Integer
            Try
                Dim pType = prepPrinterSettings.PrepPrinterDeviceSettings.Where(Function(x) x.PrepPrinterId = prepPrinterId).Select(Function(x) x.PrinterType).DefaultIfEmpty(0).FirstOrDefault()
                Select Case pType
                    Case ePrinterDeviceType.Standard
                        Return 0
                    Case Else
                        Return 1
                End Select
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return 0
            End Try
        End Function
        Private Shared Function GetPrinterName(prepPrinterId As Integer, prepPrinterSettings As PrepPrinterSettings) As String
            Try
                ' An id with no device setting prints the fixed text "Prep Printer Name".
                Dim pName = prepPrinterSettings.PrepPrinterDeviceSettings.Where(Function(x) x.PrepPrinterId = prepPrinterId).Select(Function(x) x.PrinterName).DefaultIfEmpty("Prep Printer Name").FirstOrDefault()
                Return pName
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return 0
            End Try
        End Function
    End Class
End Namespace
