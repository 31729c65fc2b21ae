''' <summary>
''' Reservation models. CloudbedsReservationRoot carries a success flag, two Long counters and an
''' array of ReservationInfo records. ReservationDisplay is a flat shape that holds a guest's name
''' parts, balance, room and status for showing one reservation.
''' </summary>
Public Class ReservationDisplay
    Public Property GuestName As String
    Public Property FirstName As String
    Public Property LastName As String
    Public Property ReservationId As String
    Public Property Balance As Double
    Public Property Room As String
    Public Property Status As String
End Class

Public Class CloudbedsReservationRoot
    Public Property Success As Boolean
    Public Property Data As ReservationInfo()
    ''' <summary>
    ''' Count and Total are independent values, and nothing here ties either one to the length of
    ''' Data.
    ''' </summary>
    Public Property Count As Long
    Public Property Total As Long
End Class


Public Class ReservationInfo

    Public Property PropertyId As Long
    Public Property ReservationId As String
    Public Property DateCreated As String
    Public Property DateModified As String
    Public Property Status As ReservationStatus
    Public Property GuestId As Long
    Public Property GuestName As String
    Public Property StartDate As String
    Public Property EndDate As String
    Public Property Adults As Long
    Public Property Children As Long
    Public Property Balance As Double
    Public Property SourceName As String
    Public Property ThirdPartyIdentifier As Object
    ''' <summary>
    ''' Guest entries are keyed by String, and each key maps to a GuestList object.
    ''' </summary>
    Public Property GuestList As Dictionary(Of String, GuestList)

End Class
