' Names the Cloudbeds operations: void, reservation fetch, custom item post.
Namespace Cloudbeds.Models
    Public Enum CloudbedsTransactionType

        VoidTransaction
        GetReservation
        PostCustomItem

    End Enum
End Namespace
