''' <summary>
''' Credit card transaction types: the ids of the CreditCardTransactionTypes rows (SALE 1, PREAUTH 4,
''' POSTAUTH 5, ADJUST 13). DebitTransaction 41 is the number that the card screen stores for a
''' debit.
''' </summary>
Public Enum CreditCardTransTypes
    CaptureTransaction = 1
    PreAuthorization = 4
    PreAuthCapture = 5
    Adjustment = 13
    DebitTransaction = 41
End Enum
