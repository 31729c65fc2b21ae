' Two enums for Uber Eats orders, one for order state and one for status, each including an
' UNKNOWN member.
Namespace UberEats
    Public Enum UberEatsOrderState
        OFFERED
        ACCEPTED
        HANDED_OFF
        SUCCEEDED
        FAILED
        UNKNOWN
    End Enum

    Public Enum UberEatsOrderStatus
        SCHEDULED
        ACTIVE
        COMPLETED
        UNKNOWN
    End Enum

End Namespace
