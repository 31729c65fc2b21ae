' Returns the largest ticket id through Entity Framework, or 0 when there are no tickets or the
' query fails.
Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers

Partial Public Class OrderEntry

    ''' <summary>
    ''' Get most recent order id
    ''' </summary>
    ''' <returns>(Integer) Most Recent Order Id</returns>
    Public Shared Async Function MostRecentOrderIdEntityFramework() As Task(Of Integer)
        Try
            Using db As New AppDBContext
                ' DefaultIfEmpty turns an empty table into a single default 0, so MaxAsync does
                ' not fail on an empty sequence.
                Return Await (From x In db.Tickets
                              Select x.TicketId).DefaultIfEmpty.MaxAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "MostRecentOrderIdEntityFramework")
            Return 0
        End Try
    End Function

End Class
