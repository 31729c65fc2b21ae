' Data model pairing a ticket with a status string and timestamp.
Imports System.ComponentModel.DataAnnotations
Public Class OrderUpdate
    <Key()>
    Public Property ID As Integer
    Public Property TicketId As Integer
    Public Property Status As String
    Public Property TimeDateStamp As Date
End Class
