' Declares the class whose partial files hold the shared prep ticket routines.
Namespace Devices.Printers.PrepTicketServer
    Public Class PrepTicketServer

    End Class
End Namespace
