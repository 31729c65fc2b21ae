Imports DataService.Tests
Imports NormeVia

''' <summary>
''' A table reservation through the reservations screen: made, listed and the guest messaged.
''' </summary>
<Collection("Desktop")>
Public Class ReservationsViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function NewReservation_IsSavedListedAndTheGuestEmailed() As Task
        Dim reservations = Await Open(Function() New ReservationsViewModel())

        reservations.MainButtonCommand.Execute("new")
        ' What the on-screen keyboard hands back for the name and the e-mail address.
        reservations.SelectedReservation.LastName = "Quill"
        reservations.SelectedReservation.Email = "quill@example.org"
        reservations.MainButtonCommand.Execute("guests")
        For Each key In {"4", "100"}
            reservations.GuestCountChangeNumberPadButtonCommand.Execute(key)
        Next
        reservations.KeyboardClickedCommand.Execute("phone")
        For Each key In {"5", "5", "5", "0", "1", "9", "9", "100"}
            reservations.GuestCountChangeNumberPadButtonCommand.Execute(key)
        Next
        reservations.MainButtonCommand.Execute("save")
        Await Until(Function() reservations.ReservationsListFiltered IsNot Nothing AndAlso reservations.ReservationsListFiltered.Any(Function(x) x.LastName = "Quill"))
        Dim saved = reservations.ReservationsListFiltered.Single(Function(x) x.LastName = "Quill")
        Assert.Equal(4, saved.Guests)
        Assert.Equal("5550199", saved.Phone)

        reservations.SelectReservationCommand.Execute(saved.ReservationId)
        reservations.MainButtonCommand.Execute("email")
        reservations.MainButtonCommand.Execute("sendmessage")
        Await Until(Function() CInt(Scalar("Select Count(*) From TextMessages Where EmailPhone = @p0", "quill@example.org")) = 1)
    End Function

End Class
