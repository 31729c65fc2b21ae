' Reads rows from the CashDrops table into CashDropInfo objects, keeping either unarchived rows or
' rows in a date range, plus the caller's filters. The rows are returned with the SQL text in a
' CashDropsSummaryData. A positive rowCount caps the result both through a Top clause and by
' stopping the read loop. On any exception the error is logged and Nothing is returned.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

Partial Public Class SummaryLists
  ''' <summary>
  ''' Populate Cash Drops List
  ''' </summary>
  Public Shared Async Function CashDropsList(ByVal isCurrentBusinessDay As Boolean,
                                          ByVal summaryDates As SummaryDates,
                                          ByVal filters As String,
                                          ByVal rowCount As Integer) As Task(Of CashDropsSummaryData)
    Try
      ' local variables
      Dim sqlCmd As SqlCommand
      Dim sql As String = String.Empty

      ' data object
      Dim cashDropsSummary As New CashDropsSummaryData

      'search query
      sql = "Select * From CashDrops Where "

      'choose dates 
      If isCurrentBusinessDay Then
        ' The current business day is chosen by the Archived flag, not by a date.
        sql &= "Archived = 0 "
      Else
        sql &= "TimeDateStamp Between " & summaryDates.strStartDateUS & " And " & summaryDates.strEndDateUS & " "
      End If

      sql &= filters

      'number of rows returned
      If rowCount > 0 Then sql = sql.Replace("* ", "Top " & rowCount.ToString & " * ")

      ' set SQL
      cashDropsSummary.Sql = sql

      ' connect and read
      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        sqlCmd = New SqlCommand(sql, sqlConn)
        Using sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
          Dim i As Integer = 0
          While Await sqlDr.ReadAsync()
            Dim cashDropInfo As New CashDropInfo
            i += 1
            With cashDropInfo
              ' The same CashDrawerId column fills both CashDrawerIdText and CashDrawerId.
              .CashDrawerIdText = DbHelpers.IntOrDefault(sqlDr("CashDrawerId"))
              .CashDropID = DbHelpers.IntOrDefault(sqlDr("CashDropId"))
              .UserId = DbHelpers.IntOrDefault(sqlDr("UserId"))
              ' The table's TerminalId column is stored as PosStationId.
              .PosStationId = DbHelpers.IntOrDefault(sqlDr("TerminalId"))
              .CashDrawerId = DbHelpers.IntOrDefault(sqlDr("CashDrawerId"))
              .Amount = DbHelpers.DoubleOrDefault(sqlDr("Amount"))
              .DrawerReset = DbHelpers.BoolOrDefault(sqlDr("DrawerReset"))
              .Archived = DbHelpers.BoolOrDefault(sqlDr("Archived"))
              .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr("TimeDateStamp"), Now)
              .DrawerResetId = DbHelpers.IntOrDefault(sqlDr("DrawerResetId"))
            End With

            cashDropsSummary.Data.Add(cashDropInfo)
            If rowCount > 0 Then
              ' With rowCount 10, the loop stops right after the tenth drop is added.
              If i >= rowCount Then Exit While
            End If
          End While
          sqlCmd.Dispose()
          sqlDr.Close()
          sqlConn.Close()
          sqlConn.Dispose()
          ' The list is returned from inside the Using blocks, which still dispose the reader and
          ' connection as control leaves them.
          Return cashDropsSummary
        End Using
      End Using
    Catch ex As Exception
      WriteErrorLog(ex)
      Return Nothing
    End Try
  End Function

End Class
