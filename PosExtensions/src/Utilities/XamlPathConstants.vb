Namespace Utilities
''' <summary>
''' The vector icon (XAML path data) shown on order type, payment method and transaction buttons.
''' Only the order type icons are known here, from EmployeeBanking: delivery orders (order type 3)
''' get the delivery icon and every other order type the dine-in icon. A payment method or
''' transaction button has no built-in icon, so its button shows its caption.
''' </summary>
Public Class XamlPathConstants

    Public Shared Function XamlPathOrderTypeIcon(orderTypeId As Integer) As String
        Return If(orderTypeId = 3, EmployeeBanking.XamlPathDeliveryIcon, EmployeeBanking.XamlPathDineInIcon)
    End Function

    Public Shared Function XamlPathPaymentMethodButtonIcon(transactionTypeId As Integer) As String
        Return String.Empty
    End Function

    Public Shared Function XamlPathTransactionButtonIcon(buttonId As Integer) As String
        Return String.Empty
    End Function

End Class
End Namespace
