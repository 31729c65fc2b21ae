' Lists GiftCardTransactions rows as GiftCardTransaction objects. For the current business day it
' keeps rows stamped after the last end of day from ManagerEndOfDay; otherwise it uses a date
' range. The caller's Filters and an optional Top cap follow. The list is returned with the SQL
' text in a GiftCardTransactionsSummaryData, or Nothing after a logged exception.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports PosExtensions.Manager.EndOfDay
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

Partial Public Class SummaryLists

  ''' <summary>
  ''' Populate Gift Card Transactions Summary List
  ''' </summary>
  Public Shared Async Function GiftCardTransactionsList(ByVal IsCurrentBusinessDay As Boolean,
                                           ByVal SummaryDates As SummaryDates,
                                           ByVal Filters As String,
                                           ByVal RowCount As Integer) As Task(Of GiftCardTransactionsSummaryData)
    Try
      Dim sqlCmd As SqlCommand
      Dim tmp As String = String.Empty
      Dim GiftCardSummary As New GiftCardTransactionsSummaryData

      tmp = "Select * From GiftCardTransactions Where "

      If IsCurrentBusinessDay Then
        Dim lastEndOfDayInfo = Await ManagerEndOfDay.GetLastEndOfDay()
        ' The strict greater-than leaves out a transaction stamped exactly at the last end-of-day
        ' time.
        tmp &= "TimeDateStamp >  '" & DateTimeHelpers.StandardDate(lastEndOfDayInfo.LastEndOfDayDate) & "' "
      Else
        tmp &= "TimeDateStamp Between " & SummaryDates.strStartDateUS & " And " & SummaryDates.strEndDateUS & " "
      End If

      tmp &= Filters

      ' For example, RowCount 30 turns "Select * From" into "Select Top 30 * From".
      If RowCount > 0 Then tmp = tmp.Replace("* ", "Top " & RowCount.ToString & " * ")

      GiftCardSummary.Sql = tmp

      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        sqlCmd = New SqlCommand(tmp, sqlConn)
        Using sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
          Dim i As Integer = 0
          While Await sqlDr.ReadAsync()
            Dim giftCardInfo As New GiftCardTransaction
            i += 1
            With giftCardInfo
              .TransactionId = DbHelpers.IntOrDefault(sqlDr("TransactionId"))
              .GiftCardStripe = DbHelpers.StringOrDefault(sqlDr("GiftCardStripe"))
              .UserId = DbHelpers.IntOrDefault(sqlDr("UserId"))
              .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr("TimeDateStamp"), Now)
              .SaleAmount = DbHelpers.DoubleOrDefault(sqlDr("SaleAmount"))
              ' Sale and add-value amounts are kept in separate fields, not netted into one
              ' amount.
              .AddValueAmount = DbHelpers.DoubleOrDefault(sqlDr("AddValueAmount"))
              .Void = DbHelpers.BoolOrDefault(sqlDr("Void"))
              .VoidReason = DbHelpers.StringOrDefault(sqlDr("VoidReason"))
              ' The table's TicketId column is stored as OrderId.
              .OrderId = DbHelpers.IntOrDefault(sqlDr("TicketId"))
            End With

            GiftCardSummary.Data.Add(giftCardInfo)

            If RowCount > 0 Then
              ' The counter stops the loop once RowCount transactions have been added.
              If i >= RowCount Then Exit While
            End If
          End While

          sqlCmd.Dispose()
          sqlDr.Close()
          sqlConn.Close()
          sqlConn.Dispose()
        End Using
      End Using
      Return GiftCardSummary
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Nothing marks failure to the caller.
      Return Nothing
    End Try
  End Function

End Class
