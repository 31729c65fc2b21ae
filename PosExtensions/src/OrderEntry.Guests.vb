' Lists the distinct guest numbers that have detail lines on an order. It reads TicketDetails
' directly with a parameterised query.
Imports System.Data.SqlClient
Imports SettingsHelpers

Partial Public Class OrderEntry
    Public Shared Async Function EnumerateOrderGuests(ByVal orderId As Integer) As Task(Of IEnumerable(Of Short))
        Dim toReturn As New List(Of Short)
        Try
            Dim sQuery As String = "SELECT DISTINCT GuestId FROM TicketDetails WHERE TicketDetails.TicketId = @TicketId"
            Using myConn As New SqlConnection(ConnectionString.ConnString())
                myConn.Open()
                Using cmd = New SqlCommand(sQuery, myConn)
                    cmd.Parameters.Add("@TicketId", SqlDbType.Int).Value = orderId
                    Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync()

                        While Await reader.ReadAsync()
                            ' Each GuestId is converted to Short as it is added. The query has no
                            ' ORDER BY, so the list follows whatever order the reader returns.
                            toReturn.Add(reader("GuestId"))
                        End While

                        cmd.Dispose()
                        reader.Close()
                        myConn.Close()
                        myConn.Dispose()

                        Return toReturn
                    End Using
                End Using
            End Using


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure this returns a list holding only guest 1 rather than an empty list. An
            ' order with no lines still returns an empty list.
            Return New List(Of Short) From {1}
        End Try
    End Function

End Class
