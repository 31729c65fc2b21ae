' Drives the reservations screen through its button commands against the running data service. The
' first test makes a reservation and fills the guest count and phone on the shared number pad. It
' saves, waits for the filtered list, then e-mails the guest and waits for the TextMessages row.
' The second test answers the seating chart request through the messenger and waits for the table
' to reach both the database and the list text.
Imports CommunityToolkit.Mvvm.Messaging
Imports DataService.Tests
Imports LormeTia.StandardMessages
Imports NormeVia

''' <summary>
''' A table reservation through the reservations screen: made, listed and the guest messaged; a
''' table picked on the seating chart is assigned to it.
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
        ' The same number pad command takes the guest count here and, after phone is chosen, the
        ' phone digits; each entry ends with 100.
        reservations.MainButtonCommand.Execute("guests")
        For Each key In {"4", "100"}
            reservations.GuestCountChangeNumberPadButtonCommand.Execute(key)
        Next
        reservations.KeyboardClickedCommand.Execute("phone")
        For Each key In {"5", "5", "5", "0", "1", "9", "9", "100"}
            reservations.GuestCountChangeNumberPadButtonCommand.Execute(key)
        Next
        reservations.MainButtonCommand.Execute("save")
        ' The save finishes after Execute returns, so the test polls until the filtered list holds
        ' the new reservation.
        Await Until(Function() reservations.ReservationsListFiltered IsNot Nothing AndAlso reservations.ReservationsListFiltered.Any(Function(x) x.LastName = "Quill"))
        Dim saved = reservations.ReservationsListFiltered.Single(Function(x) x.LastName = "Quill")
        Assert.Equal(4, saved.Guests)
        Assert.Equal("5550199", saved.Phone)

        reservations.SelectReservationCommand.Execute(saved.ReservationId)
        reservations.MainButtonCommand.Execute("email")
        reservations.MainButtonCommand.Execute("sendmessage")
        ' Exactly one TextMessages row for the address shows the message was recorded once.
        Await Until(Function() CInt(Scalar("Select Count(*) From TextMessages Where EmailPhone = @p0", "quill@example.org")) = 1)
    End Function

    <Fact>
    Public Async Function TablePickedOnTheChart_IsAssignedToTheReservation() As Task
        Dim reservations = Await Open(Function() New ReservationsViewModel())
        reservations.MainButtonCommand.Execute("new")
        reservations.SelectedReservation.LastName = "Pike"
        reservations.MainButtonCommand.Execute("save")
        Await Until(Function() reservations.ReservationsListFiltered IsNot Nothing AndAlso reservations.ReservationsListFiltered.Any(Function(x) x.LastName = "Pike"))
        Dim id = reservations.ReservationsListFiltered.Single(Function(x) x.LastName = "Pike").ReservationId
        reservations.SelectReservationCommand.Execute(id)
        ' The desktop window opens the seating chart on this request; the chart answers with the table tapped.
        WeakReferenceMessenger.Default.Register(Of ReservationSelectTableMessage)(Me, Sub(r, m) WeakReferenceMessenger.Default.Send(New ReservationUpdateTableMessage With {.SeatingChartId = 3}))
        Try
            reservations.MainButtonCommand.Execute("selecttable")
        Finally
            WeakReferenceMessenger.Default.Unregister(Of ReservationSelectTableMessage)(Me)
        End Try

        Await Until(Function() CInt(Scalar("Select SeatingChartId From Reservations Where ReservationId = @p0", id)) = 3)
        ' The list text joins the TT_TABLE text and the table number.
        Await Until(Function() reservations.ReservationsListFiltered.Single(Function(x) x.ReservationId = id).SeatingChartListText = reservations.TT_TABLE & " 3")
    End Function

End Class
