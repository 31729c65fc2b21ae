''' <summary>
''' Holds the prep text and printer id for a call-center prep ticket.
''' </summary>
Public Class CallCenterPrepTicketInfo
    Public Property PrepText As String
    Public Property PrinterId As Integer
End Class
