' Loads the open tickets a user may combine with another order, reading them straight from the
' Tickets table with a data reader and mapping each row into a Ticket. The query leaves out the
' excluded order and any archived, bar-tab, settled or voided ticket. Without cross-edit
' permission it is also limited to the given user's own tickets. Any exception is logged and an
' empty list is returned, so callers see a failure the same way as having no candidates.
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers
Imports System.Threading.Tasks
Imports System.Data.SqlClient


Partial Public Class OrderEntry
#Region "Order Combine"


    ''' <summary>
    ''' Ticket entity
    ''' </summary>
    ''' <param name="excludeOrderId"></param>
    ''' <param name="userCrossEditPermission"></param>
    ''' <param name="userId"></param>
    ''' <returns></returns>
    Public Shared Async Function CombineOrdersList(excludeOrderId As Integer,
                                       userCrossEditPermission As Boolean,
                                       userId As Integer) As Task(Of IEnumerable(Of Ticket))
        Try
            Dim strSql As String = String.Empty

            Dim orders As New List(Of Ticket)

            strSql = "Select TimeDateStamp, CustomerDetailsId, Discount, TicketId, TerminalId, Guests, "
            strSql &= "SeatingChartId, Subtotal, Tax1, Tax2, Tax3, OrderTypeId, UserId, DelayOrder, "
            strSql &= "DelayOrderDateTime  From Tickets Where TicketId <> @excludeOrderId"
            strSql &= " And Archived = 0 And BarTabId = 0 And Settled = 0 And Void = 0 Order By TicketId Asc"

            ' The user filter is spliced in by replacing the exact text "Void = 0 Order", so the
            ' base query must keep that fragment; otherwise Replace changes nothing and every
            ' user's tickets are returned.
            If userCrossEditPermission = False Then
                strSql = strSql.Replace("Void = 0 Order", "Void = 0 And UserId = @userId Order")
            End If

            Using connection As New SqlConnection(ConnectionString.ConnString(False))
                connection.Open()
                Dim commandSql As New SqlCommand(strSql, connection)
                commandSql.Parameters.AddWithValue("@excludeOrderId", excludeOrderId)
                ' @userId is always supplied so the same command works for both forms of the
                ' query, whether or not the user filter was added.
                commandSql.Parameters.AddWithValue("@userId", userId)

                ' https://docs.microsoft.com/en-us/dotnet/framework/data/adonet/asynchronous-programming
                ' https://stackoverflow.com/questions/17709758/sqldatareader-read-is-very-slow
                Using fetchData As SqlDataReader = Await commandSql.ExecuteReaderAsync()
                    While Await fetchData.ReadAsync

                        Dim orderData As New Ticket()

                        ' Each column passes through a DbHelpers default, so a NULL field gets a
                        ' fallback. Dates fall back to the current time; terminal, guests, order
                        ' type and user fall back to 1; other numbers fall back to 0; DelayOrder
                        ' falls back to False.
                        orderData.TimeDateStamp = DbHelpers.DateOrDefault(fetchData("TimeDateStamp"), Now)
                        orderData.CustomerDetailsId = DbHelpers.IntOrDefault(fetchData("CustomerDetailsId"), 0)
                        orderData.Discount = DbHelpers.DoubleOrDefault(fetchData("Discount"), 0)
                        ' The TicketId column is stored on the Ticket as OrderId.
                        orderData.OrderId = DbHelpers.IntOrDefault(fetchData("TicketId"), 0)
                        orderData.TerminalId = DbHelpers.IntOrDefault(fetchData("TerminalId"), 1)
                        orderData.Guests = DbHelpers.IntOrDefault(fetchData("Guests"), 1)
                        orderData.SeatingChartId = DbHelpers.IntOrDefault(fetchData("SeatingChartId"), 0)
                        orderData.Subtotal = DbHelpers.DoubleOrDefault(fetchData("Subtotal"), 0)
                        orderData.Tax1 = DbHelpers.DoubleOrDefault(fetchData("Tax1"), 0)
                        orderData.Tax2 = DbHelpers.DoubleOrDefault(fetchData("Tax2"), 0)
                        orderData.Tax3 = DbHelpers.DoubleOrDefault(fetchData("Tax3"), 0)
                        orderData.OrderTypeId = DbHelpers.IntOrDefault(fetchData("OrderTypeId"), 1)
                        orderData.UserId = DbHelpers.IntOrDefault(fetchData("UserId"), 1)
                        orderData.DelayOrder = DbHelpers.BoolOrDefault(fetchData("DelayOrder"), False)
                        orderData.DelayOrderDateTime = DbHelpers.DateOrDefault(fetchData("DelayOrderDateTime"), Now)
                        ' Every loaded ticket starts unselected for combining.
                        orderData.CombineIsSelected = False

                        orders.Add(orderData)

                    End While


                    commandSql.Dispose()
                    fetchData.Close()
                End Using

                connection.Close()
                connection.Dispose()
            End Using



            ' Rows arrive in ascending TicketId order and the list keeps that order.
            Return orders

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of Ticket)
        End Try

    End Function


#End Region

End Class
