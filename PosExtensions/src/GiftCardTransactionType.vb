''' <summary>
''' The TransactionType of a cloud gift card transaction: 0 is a sale; the gift card screen reads
''' any other number as added value.
''' </summary>
Public Enum GiftCardTransactionType
    Sale = 0
End Enum
