' Counts an order's items by summing Quantity over its detail lines with item types 1–5, 7 or 10.
' Other item types are left out of the count. The count falls back to 1 when the sum is NULL and
' to 0 on error.
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports PosExtensions.Common.DbHelpers

Partial Public Class OrderEntry
    Public Shared Async Function OrderItemCount(ByVal orderId As Integer) As Task(Of Integer)
        Try
            Dim sQuery As String = String.Empty
            ' The default of 1 means an order with no matching lines reports 1, not 0.
            Dim itemCount As Integer = 1
            Dim newQuery As String = String.Empty
            sQuery = "SELECT Sum(TicketDetails.Quantity) AS SumOfQuantity From TicketDetails WHERE (TicketDetails.ItemTypeId=1 OR "
            sQuery += "TicketDetails.ItemTypeId=2 OR TicketDetails.ItemTypeId=3 OR TicketDetails.ItemTypeId=4 OR TicketDetails.ItemTypeId=5 OR "
            sQuery += "TicketDetails.ItemTypeId=7 OR TicketDetails.ItemTypeId=10) AND TicketDetails.TicketId= @TicketId"

            Using myConn As New SqlConnection(ConnectionString.ConnString())
                myConn.Open()

                Dim cmd = New SqlCommand(sQuery, myConn)
                cmd.Parameters.Add("@TicketId", SqlDbType.Int).Value = orderId
                Dim reader As SqlDataReader = Await cmd.ExecuteReaderAsync()


                While Await reader.ReadAsync
                    ' An aggregate SUM with no GROUP BY yields one row, so this loop runs once.
                    ' Over zero matching lines that row holds NULL, which maps to 1.
                    itemCount = If(Not IsDBNullStd(reader("SumOfQuantity")), reader("SumOfQuantity"), 1)

                End While

                cmd.Dispose()
                reader.Close()
                myConn.Close()
                myConn.Dispose()
            End Using

            Return itemCount
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Here 0 marks a failure, while an order without matching lines yields 1.
            Return 0
        End Try
    End Function
End Class
