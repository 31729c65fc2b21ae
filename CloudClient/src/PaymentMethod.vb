''' <summary>
''' How an order is paid, with fixed numeric values 0 through 3.
''' </summary>
Public Enum PaymentMethod
    PayPal = 0
    CreditCard = 1
    InStore = 2
    Delivery = 3
End Enum
