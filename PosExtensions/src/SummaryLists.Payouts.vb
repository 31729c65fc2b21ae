' Lists PaidOutTransactions rows as PaidOutTransaction objects, keeping unarchived rows for the
' current business day or rows in a date range, plus the caller's Filters. A positive RowCount
' caps the result through a Top clause and by stopping the read loop. The list is returned with
' its SQL in a PayoutsSummaryData, or Nothing after a logged exception.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

Partial Public Class SummaryLists


  ''' <summary>
  ''' Populate Paid Outs Summary List
  ''' </summary>
  Public Shared Async Function CashPayoutsList(ByVal IsCurrentBusinessDay As Boolean,
                                                 ByVal SummaryDates As SummaryDates,
                                                 ByVal Filters As String,
                                                 ByVal RowCount As Integer) As Task(Of PayoutsSummaryData)
    Try
      ' local variables
      Dim sqlCmd As SqlCommand
      Dim sql As String = String.Empty

      ' data object
      Dim PayoutsSummary As New PayoutsSummaryData

      'search query
      sql = "Select * From PaidOutTransactions Where "

      'choose dates 
      If IsCurrentBusinessDay Then
        ' The current business day is chosen by the Archived flag, not by a date.
        sql &= "Archived = 0 "
      Else
        ' Both range bounds are inserted as given, with no quotes added here.
        sql &= "TimeDateStamp Between " & SummaryDates.strStartDateUS & " And " & SummaryDates.strEndDateUS & " "
      End If

      sql &= Filters

      'number of rows returned
      If RowCount > 0 Then sql = sql.Replace("* ", "Top " & RowCount.ToString & " * ")

      ' set SQL
      PayoutsSummary.Sql = sql

      ' connect and read
      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        sqlCmd = New SqlCommand(sql, sqlConn)
        Using sqlCmd
          Using sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
            Dim i As Integer = 0

            While Await sqlDr.ReadAsync()

              Dim paidOutInfo As New PaidOutTransaction
              i += 1

              With paidOutInfo
                ' Vendor and reason are kept as ids only; no names are looked up here.
                .Notes = DbHelpers.StringOrDefault(sqlDr("Notes"))
                .PaidOutVendorId = DbHelpers.IntOrDefault(sqlDr("PaidOutVendorId"))
                .PaidOutReasonId = DbHelpers.IntOrDefault(sqlDr("PaidOutReasonId"))
                .PaidOutId = DbHelpers.IntOrDefault(sqlDr("PaidOutID"))
                .PaidOutAmount = DbHelpers.DoubleOrDefault(sqlDr("PaidOutAmount"))
                .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr("TimeDateStamp"), Now)
                ' TerminalId and CashDrawerId pass 1 as the second argument.
                .TerminalId = DbHelpers.IntOrDefault(sqlDr("TerminalId"), 1)
                .CashDrawerId = DbHelpers.IntOrDefault(sqlDr("CashDrawerId"), 1)
                .Void = DbHelpers.BoolOrDefault(sqlDr("Void"))
                .UserId = DbHelpers.IntOrDefault(sqlDr("UserId"))
                .DrawerReset = DbHelpers.BoolOrDefault(sqlDr("DrawerReset"))
                .Archived = DbHelpers.BoolOrDefault(sqlDr("Archived"))
              End With

              PayoutsSummary.Data.Add(paidOutInfo)
              If RowCount > 0 Then
                ' RowCount 12 stops the loop after the twelfth payout is added.
                If i >= RowCount Then Exit While
              End If
            End While

            ' done, clean up
            sqlCmd.Dispose()
            sqlDr.Close()
            sqlConn.Close()
            sqlConn.Dispose()
          End Using
        End Using
      End Using

      ' return the complete day schedule
      Return PayoutsSummary
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Nothing marks failure to the caller.
      Return Nothing
    End Try
  End Function


End Class
