' Lists EmployeeActionsLog rows as UserAccessLogInfo objects. For the current business day it
' keeps only entries stamped after the last end of day from ManagerEndOfDay; otherwise it uses a
' date range. The caller's filters and an optional Top cap follow. The list is returned with its
' SQL in a UserAccessSummaryData, or Nothing after a logged exception.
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
  ''' Populate User Access Log Summary List
  ''' </summary>
  Public Shared Async Function UserAccessLogList(ByVal isCurrentBusinessDay As Boolean,
                                              ByVal summaryDates As SummaryDates,
                                              ByVal filters As String,
                                              ByVal rowCount As Integer) As Task(Of UserAccessSummaryData)
    Try

      Dim sqlCmd As SqlCommand
      Dim sql As String = String.Empty
      Dim lastEndOfDayInfo As LastEndOfDayInfo

      ' data object
      Dim userAccessSummary As New UserAccessSummaryData

      'search query
      sql = "Select * From EmployeeActionsLog Where "

      If isCurrentBusinessDay Then
        lastEndOfDayInfo = Await ManagerEndOfDay.GetLastEndOfDay()
        ' The cut-off is quoted and compared with a strict greater-than, so an action stamped
        ' exactly at the end of day is left out.
        sql &= "TimeDateStamp >  '" & DateTimeHelpers.StandardDate(lastEndOfDayInfo.LastEndOfDayDate) & "' "
      Else
        sql &= "TimeDateStamp Between " & summaryDates.strStartDateUS & " And " & summaryDates.strEndDateUS & " "
      End If

      ' Filters follow the date condition, so they need their own leading "And".
      sql &= filters

      'number of rows returned
      If rowCount > 0 Then sql = sql.Replace("* ", "Top " & rowCount.ToString & " * ")

      ' set SQL
      userAccessSummary.Sql = sql

      ' connect and read
      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        sqlCmd = New SqlCommand(sql, sqlConn)
        Using sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
          Dim i As Integer = 0

          While Await sqlDr.ReadAsync()
            Dim userAccessLogInfo As New UserAccessLogInfo
            i += 1
            With userAccessLogInfo
              .EmployeeActionsLogID = DbHelpers.IntOrDefault(sqlDr("EmployeeActionsLogID"))
              .UserId = DbHelpers.IntOrDefault(sqlDr("UserId"))
              .ActionID = DbHelpers.IntOrDefault(sqlDr("ActionID"))
              .TicketId = DbHelpers.IntOrDefault(sqlDr("TicketId"))
              ' Unlike the other lists, this table has its own PosStationId column, read directly.
              .PosStationId = DbHelpers.IntOrDefault(sqlDr("PosStationId"))
              .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr("TimeDateStamp"), Now)
            End With

            userAccessSummary.Data.Add(userAccessLogInfo)
            If rowCount > 0 Then
              ' rowCount 50 stops the loop after the fiftieth log entry.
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
      Return userAccessSummary
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Nothing marks failure to the caller.
      Return Nothing
    End Try
  End Function

End Class
