''' <summary>
''' The TransactionType of a cloud loyalty card transaction: 0 adds to the card's balance, as a
''' purchase does.
''' </summary>
Public Enum LoyaltyCardTransactionType
    Purchase = 0
End Enum
