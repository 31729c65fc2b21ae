' Loads tickets as Ticket objects into an ObservableCollection, either a single ticket by id or a
' filtered list. A non-zero orderId replaces the whole query with a lookup on that TicketId,
' ignoring the date choice, the filters and the Top clause. Otherwise tickets are chosen by
' Archived <> 1 or by OrderStarted within the range, plus the filters and an optional Top cap.
' Each ticket's total adds tax only when vatTax is off. The collection and SQL text go into a new
' OrdersSummaryData only after the read finishes; an exception is logged and Nothing is returned.
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports LormeTia
Imports PosExtensions.Common
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

Partial Public Class SummaryLists

  ''' <summary>
  ''' Populate Posting Orders Summary List
  ''' </summary>
  Public Shared Async Function OrdersSummaryList(ByVal isCurrentBusinessDay As Boolean,
                                          ByVal summaryDates As SummaryDates,
                                          ByVal vatTax As Boolean,
                                          ByVal roundFactor As Double,
                                          ByVal filters As String, ByVal rowCount As Integer, ByVal orderId As Integer) As Task(Of OrdersSummaryData)
    Try
      Dim tickets As New ObservableCollection(Of Ticket)
      Dim sqlCmd As SqlCommand
      Dim sql As String = String.Empty

      ' A zero orderId means list mode; any other value fetches that single ticket.
      If orderId = 0 Then
        'search query
        sql = "Select * From Tickets Where "

        'choose dates 
        If isCurrentBusinessDay Then
          ' The current day uses Archived <> 1 here, and the range below is applied to
          ' OrderStarted rather than TimeDateStamp.
          sql &= "Archived <> 1 "
        Else
          sql &= "OrderStarted Between " & summaryDates.strStartDateUS & " And " & summaryDates.strEndDateUS & " "
        End If

        ' Filters are appended directly after the date condition, so they need a leading "And".
        sql &= filters

        'number of rows returned
        If rowCount > 0 Then sql = sql.Replace("* ", "Top " & rowCount & " * ")
      Else
        ' For example, orderId 42 gives "Select * From Tickets Where TicketId = 42". rowCount
        ' still caps the read loop in this mode.
        sql = "Select * From Tickets Where TicketId = " & orderId
      End If


      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        sqlCmd = New SqlCommand(sql, sqlConn)
        Using sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
          Dim i As Integer = 0

          While Await sqlDr.ReadAsync()
            Dim ticket As New Ticket()
            i += 1

            With ticket
              .OrderId = DbHelpers.IntOrDefault(sqlDr("TicketId"))
              ' The same TicketId column is also read as text, with 0 passed as the second
              ' argument.
              .OrderIdText = DbHelpers.StringOrDefault(sqlDr("TicketId"), 0)
              .UserId = DbHelpers.IntOrDefault(sqlDr("UserId"))
              .LoyaltyCard.LoyaltyCardId = DbHelpers.IntOrDefault(sqlDr("LoyaltyCardId"))
              .DrawerResetId = DbHelpers.IntOrDefault(sqlDr("DrawerResetId"))
              .CustomerDetailsId = DbHelpers.IntOrDefault(sqlDr("CustomerDetailsId"))
              .DeliveryCharge = DbHelpers.DoubleOrDefault(sqlDr("DeliveryCharge"))
              ' OrderTypeId, TerminalId and Guests pass 1 as the second argument, while the other
              ' integer fields use the helper's one-argument form.
              .OrderTypeId = DbHelpers.IntOrDefault(sqlDr("OrderTypeId"), 1)
              .TerminalId = DbHelpers.IntOrDefault(sqlDr("TerminalId"), 1)
              .Guests = DbHelpers.IntOrDefault(sqlDr("Guests"), 1)
              .Subtotal = DbHelpers.DoubleOrDefault(sqlDr("Subtotal"))
              .Tax1 = DbHelpers.DoubleOrDefault(sqlDr("Tax1"))
              .Tax2 = DbHelpers.DoubleOrDefault(sqlDr("Tax2"))
              .Tax3 = DbHelpers.DoubleOrDefault(sqlDr("Tax3"))
              .TaxTotal = .Tax1 + .Tax2 + .Tax3
              .TaxExempt = DbHelpers.BoolOrDefault(sqlDr("TaxExempt"))
              .Split = DbHelpers.IntOrDefault(sqlDr("Split"))
              .Combined = DbHelpers.BoolOrDefault(sqlDr("Combined"))
              ' A combined ticket gets its order-details button disabled.
              .OrderDetailsButtonEnabled = Not .Combined
              .NewTicketId = DbHelpers.IntOrDefault(sqlDr("NewTicketId"))
              .SurchargeAmount = DbHelpers.DoubleOrDefault(sqlDr("SurchargeAmount"))
              .GratuityAmount = DbHelpers.DoubleOrDefault(sqlDr("GratuityAmount"))
              .Bank = DbHelpers.BoolOrDefault(sqlDr("Bank"))
              .BarTabId = DbHelpers.IntOrDefault(sqlDr("BarTabId"))
              .Settled = DbHelpers.BoolOrDefault(sqlDr("Settled"))
              .Void = DbHelpers.BoolOrDefault(sqlDr("Void"))
              .VoidUserId = DbHelpers.IntOrDefault(sqlDr("VoidUserId"))
              .VoidReasonId = DbHelpers.IntOrDefault(sqlDr("VoidReasonId"))
              .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr("TimeDateStamp"), Now)
              .DeliveryStatus = DbHelpers.IntOrDefault(sqlDr("DeliveryStatus"))
              .DrawerId = DbHelpers.IntOrDefault(sqlDr("DrawerId"))
              .DrawerReset = DbHelpers.BoolOrDefault(sqlDr("DrawerReset"))
              .Archived = DbHelpers.BoolOrDefault(sqlDr("Archived"))
              .CheckIn = DbHelpers.BoolOrDefault(sqlDr("CheckIn"))
              .RefundId = DbHelpers.IntOrDefault(sqlDr("RefundId"))
              .BarTaxInc1 = DbHelpers.DoubleOrDefault(sqlDr("BarTaxInc1"))
              .BarTaxInc2 = DbHelpers.DoubleOrDefault(sqlDr("BarTaxInc2"))
              .BarTaxInc3 = DbHelpers.DoubleOrDefault(sqlDr("BarTaxInc3"))
              .SRMStatus = DbHelpers.IntOrDefault(sqlDr("SRMStatus"))
              .OrderStarted = DbHelpers.DateOrDefault(sqlDr("OrderStarted"), Now)
              .DelayOrder = DbHelpers.BoolOrDefault(sqlDr("DelayOrder"))
              .DelayOrderDateTime = DbHelpers.DateOrDefault(sqlDr("DelayOrderDateTime"), Now)
              .SeatingChartId = DbHelpers.IntOrDefault(sqlDr("SeatingChartID"))
              .Discount = DbHelpers.DoubleOrDefault(sqlDr("Discount"))
              ' Each If(x, 0) treats a value of Nothing as zero. For example, Subtotal 10,
              ' gratuity Nothing, surcharge 1, delivery 0 and discount 2 give 9 before tax.
              .OrderTotal = If(.Subtotal, 0) + If(.GratuityAmount, 0) + If(.SurchargeAmount, 0) + If(.DeliveryCharge, 0) - If(.Discount, 0)
              ' Only without VAT is the tax added; continuing the example, a tax total of 0.8
              ' makes the total 9.8.
              If Not vatTax Then .OrderTotal += If(.TaxTotal, 0)
            End With

            tickets.Add(ticket)
            If rowCount > 0 Then
              ' With rowCount 100 the loop stops after the hundredth ticket.
              If i >= rowCount Then Exit While
            End If
          End While

          sqlCmd.Dispose()
          sqlDr.Close()
          sqlConn.Close()
          sqlConn.Dispose()

          ' The Sql property is set only here, so a failed read returns no SQL text at all.
          Return New OrdersSummaryData With {.Data = tickets, .Sql = sql}
        End Using
      End Using
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Nothing marks failure to the caller.
      Return Nothing
    End Try
  End Function

End Class
