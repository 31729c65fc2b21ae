' Declares the value sets for call-center transaction kinds, reservation states, log kinds and
' order statuses, plus a class that pairs an order status with its text.
Imports Newtonsoft.Json
Imports System.Text.Json.Serialization

Public Enum CallCenterTransactionType

    SyncData
    GetOrders

End Enum

Public Enum ReservationStatus
    not_confirmed
    confirmed
    canceled
    checked_in
    checked_out
    no_show
End Enum
Public Enum SendLogType
    DebugLog
    ErrorLog
End Enum


Public Module CallCenterEnums

    Public Class OrderStatusUpdateText

        Public Property OrderStatusId As eOrderStatus
        Public Property OrderStatusText As String


    End Class

    ''' <summary>
    ''' Members take implicit values from 0, so AnyStatus is 0 and PaidCustomPaymentAtCallCenter is
    ''' 16; inserting a member shifts every later number.
    ''' </summary>
    Public Enum eOrderStatus

        AnyStatus
        SubmittedAtCallCenter
        PaidCreditAtCallCenter
        SentToStore
        ReceivedAtStore
        DriverAssigned
        DriverSentOut
        DriverReturned
        OrderPaidAndClosed
        RecalledAndSubmitted
        Cancelled
        Voided
        Archived
        NoteAdded
        CreditCardTransactionVoided
        CheckedInAtStore
        PaidCustomPaymentAtCallCenter

    End Enum

End Module
