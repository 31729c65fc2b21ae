' Declares thirteen named Integer values in ViewModels, numbered 0 through 12 in order;
' OrderEntrySubmit is 0, so an unset variable of this type holds it.
Namespace ViewModels
Public Enum SubmitConfirmationCaller
    OrderEntrySubmit
    OrderEntrySubmitBank
    OrderEntrySubmitCash
    OrderEntrySubmitCredit
    OrderEntrySubmitSettle
    Combine
    SplitEven
    SplitByGuest
    SplitByItem
    SettleCash
    SettleManualCredit
    SettleCustomerAccount
    SettleCustomPayment
End Enum
End Namespace
