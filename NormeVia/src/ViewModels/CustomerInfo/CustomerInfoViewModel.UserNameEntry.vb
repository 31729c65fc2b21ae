' Completes InitialSetup before user-name entry opens, then reports success.
Imports NormeVia.ViewModels.Base

Namespace ViewModels.CustomerInfo
    Partial Public Class CustomerInfoViewModel
        Inherits BaseViewModel

        Private Async Function OpenUserNameEntry() As Task(Of Boolean)

            Await InitialSetup()

            ' True is unconditional; a failing InitialSetup throws instead of returning.
            Return True

        End Function

    End Class
End Namespace
