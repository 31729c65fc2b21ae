' Saves, loads and deletes Reservation records through Entity Framework, with each call opening
' its own AppDBContext so no tracked state is shared between calls. Every method writes any
' exception to ErrorLog and returns a fallback (0, Nothing or False) instead of throwing, so
' callers must check the result.
Imports System.Data.Entity
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers

Public Class ReservationsHelpers
    Public Shared Async Function SaveReservation(reservation As Reservation) As Task(Of Integer)
        Try
            Using db = New AppDBContext
                ' An id of 0 marks a new record to insert; any other id is treated as an existing
                ' row.
                If reservation.ReservationId = 0 Then
                    db.Reservations.Add(reservation)
                Else
                    ' Marking the detached entity Modified attaches it and updates all its
                    ' properties.
                    db.Entry(reservation).State = Entity.EntityState.Modified
                End If
                Await db.SaveChangesAsync
                Return reservation.ReservationId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function GetReservations(reservationType As ReservationType, startDate As Date, endDate As Date) As Task(Of IEnumerable(Of Reservation))
        Try
            Using db = New AppDBContext
                If reservationType = ReservationType.Regular Then
                    ' Regular reservations are filtered by an inclusive date range; any other type
                    ' falls through to non-archived waitlist entries, ignoring both dates.
                    Return Await db.Reservations.Where(Function(x) x.ReservationDate >= startDate And x.ReservationDate <= endDate And x.ReservationType = ReservationType.Regular).ToListAsync
                End If
                Return Await db.Reservations.Where(Function(x) x.Archived = False And x.ReservationType = ReservationType.Waitlist).ToListAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function DeleteReservation(reservation As Reservation) As Task(Of Boolean)
        Try
            Using db = New AppDBContext
                ' Setting the state to Deleted attaches the detached entity, so its key decides
                ' which row is removed.
                db.Entry(reservation).State = Entity.EntityState.Deleted
                Await db.SaveChangesAsync
                Return True
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
