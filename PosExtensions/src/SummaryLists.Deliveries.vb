' Lists deliveries with their ticket amounts and customer names by joining Deliveries, Tickets,
' CustomerDetails and Customers. The rows are limited to unarchived tickets or a date range, plus
' the caller's filters. Because several tables are joined, a UserId condition in the filters is
' first qualified with Tickets. A positive rowCount is applied by inserting Top after Select and
' by stopping the read loop. Each row becomes a DeliveryInfo with a combined customer name and an
' order total that leaves out tax when vatTax is set. The list and its SQL are returned, or
' Nothing after a logged exception.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

<System.Runtime.Serialization.DataContract>
Partial Public Class SummaryLists


  ''' <summary>
  ''' Populate Posting Deliveries Summary List
  ''' </summary>
  Public Shared Async Function DeliveriesSummaryList(ByVal isCurrentBusinessDay As Boolean,
                                              ByVal summaryDates As SummaryDates,
                                              ByVal filters As String, ByVal rowCount As Integer, ByVal vatTax As Boolean) As Task(Of DeliveriesSummaryData)
    Try
      Dim DeliveriesSummary As New DeliveriesSummaryData
      Dim sqlCmd As SqlCommand
      Dim tmp As String = String.Empty
      ' tmp and nameText hold the first and last name of the current row, and are reassigned for
      ' every row before use.
      Dim nameText As String = String.Empty
      'update conditions for search filter 
      filters = Replace(filters, "And UserId =", "And Tickets.UserId =")

      'select statement
      Dim sql As String = "Select Customers.LastName, Customers.FirstName, Deliveries.DeliveryId, Tickets.TicketId, Tickets.CustomerDetailsId, CustomerDetails.CustomerId, Tickets.UserId,  "
      sql &= "Tickets.TimeDateStamp, Deliveries.TimeOut, Deliveries.TimeIn, Tickets.Void, Tickets.Archived, "
      sql &= "Tickets.Subtotal, Tickets.Tax1, Tickets.Tax2, Tickets.Tax3, Tickets.GratuityAmount, Tickets.SurchargeAmount, Tickets.DeliveryCharge, Tickets.Discount "
      ' The inner joins drop any delivery whose ticket, customer details or customer row is
      ' missing.
      sql &= "From Deliveries INNER Join Tickets On Deliveries.TicketId = Tickets.TicketId INNER Join "
      sql &= "CustomerDetails On Tickets.CustomerDetailsId = CustomerDetails.CustomerDetailsId INNER Join "
      sql &= "Customers On CustomerDetails.CustomerId = Customers.CustomerId Where "

      'choose dates 
      If isCurrentBusinessDay Then
        sql &= "Tickets.Archived = 0 "
      Else
        ' The range applies to the ticket's stamp; both bounds are inserted as given, with no
        ' quotes added here.
        sql &= "Tickets.TimeDateStamp Between " & summaryDates.strStartDateUS & " And " & summaryDates.strEndDateUS & " "
      End If

      ' By this point, the exact-case text "And UserId =" in filters has been rewritten; for
      ' example, "And UserId = 5" became "And Tickets.UserId = 5".
      sql &= filters

      'number of rows returned
      If rowCount > 0 Then sql = Replace(sql, "Select ", "Select Top " & rowCount & " ")

      ' Sql records the final text, including any Top insertion; with rowCount 50 it begins
      ' "Select Top 50 Customers.LastName".
      DeliveriesSummary.Sql = sql

      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        sqlCmd = New SqlCommand(sql, sqlConn)
        ' This reader is not in a Using block; it is closed explicitly after the loop.
        Dim sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
        Dim i As Integer = 0

        While Await sqlDr.ReadAsync()
          Dim deliveryInfo As New DeliveryInfo
          i += 1

          With deliveryInfo
            .DeliveryID = DbHelpers.IntOrDefault(sqlDr("DeliveryID"))
            .CustomerDetailsId = DbHelpers.IntOrDefault(sqlDr("CustomerDetailsId"))
            .TicketId = DbHelpers.IntOrDefault(sqlDr("TicketId"))
            .UserId = DbHelpers.IntOrDefault(sqlDr("UserId"))
            .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr("TimeDateStamp"), Now)
            .TimeOut = DbHelpers.DateOrDefault(sqlDr("TimeOut"), Now)
            .TimeIn = DbHelpers.DateOrDefault(sqlDr("TimeIn"), Now)
            .Void = DbHelpers.BoolOrDefault(sqlDr("Void"))
            .Archived = DbHelpers.BoolOrDefault(sqlDr("Archived"))
            .Subtotal = DbHelpers.DoubleOrDefault(sqlDr("Subtotal"))
            .Tax1 = DbHelpers.DoubleOrDefault(sqlDr("Tax1"))
            .Tax2 = DbHelpers.DoubleOrDefault(sqlDr("Tax2"))
            .Tax3 = DbHelpers.DoubleOrDefault(sqlDr("Tax3"))
            .TaxTotal = .Tax1 + .Tax2 + .Tax3
            .GratuityAmount = DbHelpers.DoubleOrDefault(sqlDr("GratuityAmount"))
            .SurchargeAmount = DbHelpers.DoubleOrDefault(sqlDr("SurchargeAmount"))
            .DeliveryCharge = DbHelpers.DoubleOrDefault(sqlDr("DeliveryCharge"))
            .Discount = DbHelpers.DoubleOrDefault(sqlDr("Discount"))

            ' The first and last names are joined with a space only when the first name is
            ' non-empty, then trimmed. "Ann" and "Lee" give "Ann Lee", an empty first name with
            ' "Lee" gives "Lee", and two empty names give an empty string.
            tmp = DbHelpers.StringOrDefault(DbHelpers.StringOrDefault(sqlDr("FirstName"), ""))
            nameText = DbHelpers.StringOrDefault(DbHelpers.StringOrDefault(sqlDr("LastName"), ""))
            .CustomerNameText = Trim(tmp & If(Len(tmp) > 0, " ", String.Empty) & nameText)

            ' Example: Subtotal 30, taxes 2 + 1 + 0, no gratuity or surcharge, delivery 3,
            ' discount 5 gives 28 with vatTax and 31 without it.
            If vatTax Then
              .OrderTotal = .Subtotal + .GratuityAmount + .SurchargeAmount + .DeliveryCharge - .Discount
            Else
              .OrderTotal = .Subtotal + .TaxTotal + .GratuityAmount + .SurchargeAmount + .DeliveryCharge - .Discount
            End If
          End With

          DeliveriesSummary.Data.Add(deliveryInfo)
          If rowCount > 0 Then
            ' rowCount 50 ends the loop after the fiftieth delivery; zero or less reads all rows.
            If i >= rowCount Then Exit While
          End If
        End While

        sqlCmd.Dispose()
        sqlDr.Close()
        sqlConn.Close()
        sqlConn.Dispose()
      End Using

      Return DeliveriesSummary
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Nothing marks failure to the caller.
      Return Nothing
    End Try
  End Function

End Class
