''' <summary>
''' Holds simple data classes passed as messages inside the client: cloud transaction results with
''' the card and its gift or loyalty transaction, token success and authentication error text, and
''' cards awaiting loyalty verification.
''' </summary>
Public Class Messaging
    Public Class CloudClientShowResultsMessage
        Property TransactionType As DatabaseRoutines.CloudServiceTransactionType
        Property Card As Card
        Property GiftTransaction As GiftCardTransaction
        Property LoyaltyTransaction As LoyaltyCardTransaction
        Property Results As String
    End Class

    Public Class TokenSuccessfulMessage
        Property Message As String
    End Class

    Public Class AuthenticationErrorMessage
        Property Message As String
    End Class

    Public Class LoyaltyCardVerificationMessage
        Property Card As Card
    End Class

End Class
