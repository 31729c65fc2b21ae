''' <summary>
''' Holds one guest's details as plain auto-properties with no logic: name parts, contact and
''' address, birthdate, identity document, tax and company data, and stay details. Dates are kept as
''' strings, so no format is enforced here. Room data appears both as a RoomInfo array and as single
''' RoomId and RoomName fields.
''' </summary>
Public Class GuestList

    Property GuestName As String
    Property GuestFirstName As String
    Property GuestLastName As String
    Property GuestEmail As String
    Property GuestPhone As String
    Property GuestCellPhone As String
    Property GuestAddress As String
    Property GuestAddress2 As String
    Property GuestCity As String
    Property GuestState As String
    Property GuestCountry As String
    Property GuestZip As String
    Property GuestBirthdate As String
    Property GuestDocumentType As String
    Property GuestDocumentNumber As String
    Property GuestDocumentIssueDate As String
    Property GuestDocumentIssuingCountry As String
    Property GuestDocumentExpirationDate As String
    Property TaxId As String
    Property CompanyTaxId As String
    Property CompanyName As String
    Property SubReservationId As String
    Property StartDate As String
    Property EndDate As String
    Property AssignedRoom As Boolean
    Property IsAnonymized As Boolean
    Property Rooms As RoomInfo()
    Property RoomId As String
    Property RoomName As String
    Property IsMainGuest As Boolean

End Class
