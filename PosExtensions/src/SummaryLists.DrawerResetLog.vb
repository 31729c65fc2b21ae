' Reads drawer-reset log rows into a DrawerResetLogSummaryData, and fetches the stored text report
' of a single drawer reset or end-of-day entry. The list method builds its SQL by hand. For the
' current business day it keeps only rows stamped after the last end of day; otherwise it uses a
' date range. Caller filters and an optional Top cap follow, and rows are read through SqlClient.
' The two report lookups instead query AppDBContext for the TextReport matching an id. The list
' returns Nothing after a logged exception, while the lookups return an empty string.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports LormeTia
Imports PosExtensions.Common
Imports PosExtensions.Manager.EndOfDay
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

Partial Public Class SummaryLists

  ''' <summary>
  ''' Populate Drawer Reset Log List
  ''' </summary>
  Public Shared Async Function DrawerResetLogList(ByVal isCurrentBusinessDay As Boolean,
                                                  ByVal summaryDates As SummaryDates,
                                                  ByVal filters As String,
                                                  ByVal rowCount As Integer) As Task(Of DrawerResetLogSummaryData)
    Try
      ' local variables
      Dim sqlCmd As SqlCommand
      Dim sql As String = ""

      ' data object
      Dim drawerLogSummary As New DrawerResetLogSummaryData

      'search query
      sql = "Select * From DrawerResetLog Where "

      ' The current business day is defined by the last end-of-day time, not by an Archived flag.
      If isCurrentBusinessDay Then
        Dim lastEndOfDayInfo = Await ManagerEndOfDay.GetLastEndOfDay()
        ' The strict greater-than excludes a reset stamped exactly at the end-of-day time.
        sql &= "TimeDateStamp >  '" & DateTimeHelpers.StandardDate(lastEndOfDayInfo.LastEndOfDayDate) & "' "
      Else
        sql &= "TimeDateStamp Between " & summaryDates.strStartDateUS & " And " & summaryDates.strEndDateUS & " "
      End If

      sql &= filters

      'number of rows returned
      If rowCount > 0 Then sql = sql.Replace("* ", "Top " & rowCount.ToString & " * ")

      ' set SQL
      drawerLogSummary.Sql = sql

      ' connect and read
      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        sqlCmd = New SqlCommand(sql, sqlConn)
        Using sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
          Dim i As Integer = 0
          While Await sqlDr.ReadAsync()
            Dim drawerLogInfo As New DrawerResetLogInfo
            i += 1
            With drawerLogInfo
              .DrawerResetId = DbHelpers.IntOrDefault(sqlDr("DrawerResetId"))
              .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr("TimeDateStamp"), Now)
              .TerminalId = DbHelpers.IntOrDefault(sqlDr("TerminalId"))
              .CashDrawerId = DbHelpers.IntOrDefault(sqlDr("CashDrawerId"))
              .CashInDrawer = DbHelpers.DoubleOrDefault(sqlDr("CashInDrawer"))
              .TicketCount = DbHelpers.IntOrDefault(sqlDr("TicketCount"))
              .UserId = DbHelpers.IntOrDefault(sqlDr("UserId"))
              .OverShortAmount = DbHelpers.DoubleOrDefault(sqlDr("OverShortAmount"))
              ' The full text report is loaded for every row in the list, not only on demand.
              .TextReport = DbHelpers.StringOrDefault(sqlDr("TextReport"))
            End With

            drawerLogSummary.Data.Add(drawerLogInfo)
            If rowCount > 0 Then
              ' rowCount 5 stops the loop after the fifth log row is added.
              If i >= rowCount Then Exit While
            End If
          End While

          ' done, clean up
          sqlCmd.Dispose()
          sqlDr.Close()
          sqlConn.Close()
          sqlConn.Dispose()
        End Using
      End Using

      ' The list is returned after the Using blocks have closed the reader and connection.
      Return drawerLogSummary
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Nothing marks failure to the caller.
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Returns the TextReport of the DrawerResetLog row with this DrawerResetId. When no row matches,
  ''' FirstOrDefaultAsync yields Nothing, which is distinct from the empty string returned after an
  ''' error.
  ''' </summary>
  Public Shared Async Function DrawerResetReport(ByVal id As Integer) As Task(Of String)
    Try

      Using db As New AppDBContext
        Return Await (From x In db.DrawerResetLog Where x.DrawerResetId = id Select x.TextReport).FirstOrDefaultAsync()
      End Using
    Catch ex As Exception
      WriteErrorLog(ex)
      Return String.Empty
    End Try
  End Function

  ''' <summary>
  ''' Returns the TextReport of the BusinessDayLog row with this LogId, the same id that
  ''' EndOfDayLogList puts in each entry. A missing row yields Nothing, and an error yields an empty
  ''' string.
  ''' </summary>
  Public Shared Async Function EndOfDayReport(ByVal id As Integer) As Task(Of String)
    Try

      Using db As New AppDBContext
        Return Await (From x In db.BusinessDayLog Where x.LogId = id Select x.TextReport).FirstOrDefaultAsync()
      End Using
    Catch ex As Exception
      WriteErrorLog(ex)
      Return String.Empty
    End Try
  End Function

End Class
