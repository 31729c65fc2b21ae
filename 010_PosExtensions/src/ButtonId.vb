''' <summary>
''' Ids of the transaction buttons (uiTransactionButtons.ButtonId). The buttons are added in
''' position order, Table Management at 8 and Call Center Messages at 9, so Uber Eats is 10.
''' </summary>
Public Enum ButtonId As Integer
    UberEats = 10
End Enum
