''' <summary>
''' Ids of the transaction buttons (uiTransactionButtons.ButtonId). The buttons are added in
''' position order: New Delivery is 1 and Credit Cards 7 (the version updates set them by id),
''' Table Management at 8 and Call Center Messages at 9, so Uber Eats is 10.
''' </summary>
Public Enum ButtonId As Integer
    Deliveries = 1
    CustomerAccount = 2
    GiftCard = 3
    NoSale = 4
    Payout = 5
    Refund = 6
    CreditCard = 7
    ManageTables = 8
    CallCenterMessages = 9
    UberEats = 10
End Enum
