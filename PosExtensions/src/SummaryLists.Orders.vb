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

      If orderId = 0 Then
        'search query
        sql = "Select * From Tickets Where "

        'choose dates 
        If isCurrentBusinessDay Then
          sql &= "Archived <> 1 "
        Else
          sql &= "OrderStarted Between " & summaryDates.strStartDateUS & " And " & summaryDates.strEndDateUS & " "
        End If

        sql &= filters

        'number of rows returned
        If rowCount > 0 Then sql = sql.Replace("* ", "Top " & rowCount & " * ")
      Else
        sql = "Select * From Tickets Where TicketId = " & orderId
      End If


      Dim sqlConn As New SqlConnection(ConnString())
      sqlConn.Open()

      sqlCmd = New SqlCommand(sql, sqlConn)
      Dim sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
      Dim i As Integer = 0

      While Await sqlDr.ReadAsync()
        Dim ticket As New Ticket()
        i += 1

        With ticket
          .OrderId = DbHelpers.IsIntNullOrEmpty(sqlDr("TicketId"))
          .OrderIdText = DbHelpers.IsStringNullOrEmpty(sqlDr("TicketId"), 0)
          .UserId = DbHelpers.IsIntNullOrEmpty(sqlDr("UserId"))
          .LoyaltyCard.LoyaltyCardId = DbHelpers.IsIntNullOrEmpty(sqlDr("LoyaltyCardId"))
          .DrawerResetId = DbHelpers.IsIntNullOrEmpty(sqlDr("DrawerResetId"))
          .CustomerDetailsId = DbHelpers.IsIntNullOrEmpty(sqlDr("CustomerDetailsId"))
          .DeliveryCharge = DbHelpers.IsDoubleNullOrEmpty(sqlDr("DeliveryCharge"))
          .OrderTypeId = DbHelpers.IsIntNullOrEmpty(sqlDr("OrderTypeId"), 1)
          .TerminalId = DbHelpers.IsIntNullOrEmpty(sqlDr("TerminalId"), 1)
          .Guests = DbHelpers.IsIntNullOrEmpty(sqlDr("Guests"), 1)
          .Subtotal = DbHelpers.IsDoubleNullOrEmpty(sqlDr("Subtotal"))
          .Tax1 = DbHelpers.IsDoubleNullOrEmpty(sqlDr("Tax1"))
          .Tax2 = DbHelpers.IsDoubleNullOrEmpty(sqlDr("Tax2"))
          .Tax3 = DbHelpers.IsDoubleNullOrEmpty(sqlDr("Tax3"))
          .TaxTotal = .Tax1 + .Tax2 + .Tax3
          .TaxExempt = DbHelpers.IsBoolNullOrEmpty(sqlDr("TaxExempt"))
          .Split = DbHelpers.IsIntNullOrEmpty(sqlDr("Split"))
          .Combined = DbHelpers.IsBoolNullOrEmpty(sqlDr("Combined"))
          .OrderDetailsButtonEnabled = Not .Combined
          .NewTicketId = DbHelpers.IsIntNullOrEmpty(sqlDr("NewTicketId"))
          .SurchargeAmount = DbHelpers.IsDoubleNullOrEmpty(sqlDr("SurchargeAmount"))
          .GratuityAmount = DbHelpers.IsDoubleNullOrEmpty(sqlDr("GratuityAmount"))
          .Bank = DbHelpers.IsBoolNullOrEmpty(sqlDr("Bank"))
          .BarTabId = DbHelpers.IsIntNullOrEmpty(sqlDr("BarTabId"))
          .Settled = DbHelpers.IsBoolNullOrEmpty(sqlDr("Settled"))
          .Void = DbHelpers.IsBoolNullOrEmpty(sqlDr("Void"))
          .VoidUserId = DbHelpers.IsIntNullOrEmpty(sqlDr("VoidUserId"))
          .VoidReasonId = DbHelpers.IsIntNullOrEmpty(sqlDr("VoidReasonId"))
          .TimeDateStamp = DbHelpers.IsDateNullOrEmpty(sqlDr("TimeDateStamp"), Now)
          .DeliveryStatus = DbHelpers.IsIntNullOrEmpty(sqlDr("DeliveryStatus"))
          .DrawerId = DbHelpers.IsIntNullOrEmpty(sqlDr("DrawerId"))
          .DrawerReset = DbHelpers.IsBoolNullOrEmpty(sqlDr("DrawerReset"))
          .Archived = DbHelpers.IsBoolNullOrEmpty(sqlDr("Archived"))
          .CheckIn = DbHelpers.IsBoolNullOrEmpty(sqlDr("CheckIn"))
          .RefundId = DbHelpers.IsIntNullOrEmpty(sqlDr("RefundId"))
          .BarTaxInc1 = DbHelpers.IsDoubleNullOrEmpty(sqlDr("BarTaxInc1"))
          .BarTaxInc2 = DbHelpers.IsDoubleNullOrEmpty(sqlDr("BarTaxInc2"))
          .BarTaxInc3 = DbHelpers.IsDoubleNullOrEmpty(sqlDr("BarTaxInc3"))
          .SRMStatus = DbHelpers.IsIntNullOrEmpty(sqlDr("SRMStatus"))
          .OrderStarted = DbHelpers.IsDateNullOrEmpty(sqlDr("OrderStarted"), Now)
          .DelayOrder = DbHelpers.IsBoolNullOrEmpty(sqlDr("DelayOrder"))
          .DelayOrderDateTime = DbHelpers.IsDateNullOrEmpty(sqlDr("DelayOrderDateTime"), Now)
          .SeatingChartId = DbHelpers.IsIntNullOrEmpty(sqlDr("SeatingChartID"))
          .Discount = DbHelpers.IsDoubleNullOrEmpty(sqlDr("Discount"))
          .OrderTotal = If(.Subtotal, 0) + If(.GratuityAmount, 0) + If(.SurchargeAmount, 0) + If(.DeliveryCharge, 0) - If(.Discount, 0)
          If Not vatTax Then .OrderTotal += If(.TaxTotal, 0)
        End With

        tickets.Add(ticket)
        If rowCount > 0 Then
          If i >= rowCount Then Exit While
        End If
      End While

      sqlCmd.Dispose()
      sqlDr.Close()
      sqlConn.Close()
      sqlConn.Dispose()

      Return New OrdersSummaryData With {.Data = tickets, .Sql = sql}
    Catch ex As Exception
      WriteErrorLog(ex)
      Return Nothing
    End Try
  End Function

End Class
