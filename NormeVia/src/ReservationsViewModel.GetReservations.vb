' Reloads the reservation list for the current type and date range from the server and fills each
' entry's display texts through SetReservationText. It then publishes the result to
' ReservationsListFiltered, narrowed by whichever status filter is set.
Imports LormeTia
Imports System.Collections.ObjectModel
Imports SettingsHelpers

Partial Public Class ReservationsViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel


#Region "Get Data"


    Private Async Function GetReservations() As Task

        Try
            Dim t = Await HttpClient.GetReservations(ReservationType, StartDate, EndDate)
            Dim x = New ObservableCollection(Of Reservation)(t)

            For Each item In x
                SetReservationText(item)
            Next

            ' Filters are checked in this order and only the first true one applies; MainButton
            ' clears the other three before toggling one, so from there at most one is set.
            If SeatedFilter Then
                ReservationsListFiltered = New ObservableCollection(Of Reservation)(From i In x Where i.Seated)
            ElseIf ConfirmedFilter Then
                ReservationsListFiltered = New ObservableCollection(Of Reservation)(From i In x Where i.Confirmed)
            ElseIf NoShowFilter Then
                ReservationsListFiltered = New ObservableCollection(Of Reservation)(From i In x Where i.NoShow)
            ElseIf CanceledFilter Then
                ReservationsListFiltered = New ObservableCollection(Of Reservation)(From i In x Where i.Canceled)
            Else
                ReservationsListFiltered = New ObservableCollection(Of Reservation)(x)
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

End Class
