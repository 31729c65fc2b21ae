Namespace Devices.Printers.PrepTicketServer
''' <summary>
''' PrepPrinterDeviceSettings.PrinterType as the prep ticket server reads it: 0 is a standard
''' (Windows) printer whose font size is a point size; any other value is a command printer
''' (GetPrinterType gives 1 for all of them).
''' </summary>
Public Enum ePrinterDeviceType As Integer
    Standard = 0
End Enum
End Namespace
