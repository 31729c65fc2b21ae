' Lists BusinessDayLog entries as EndOfDaySummaryInfo objects, including each entry's text report
' and notes. For the current business day, the query keeps entries stamped after the last end of
' day reported by ManagerEndOfDay. Otherwise it uses a date range, then the caller's Filters and
' an optional Top cap. The list comes back with its SQL in an EndOfDaySummaryData, or Nothing
' after a logged exception.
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
  ''' Populate End Of Day Log Summary List
  ''' </summary>
  Public Shared Async Function EndOfDayLogList(ByVal IsCurrentBusinessDay As Boolean,
                                                 ByVal SummaryDates As SummaryDates,
                                                 ByVal Filters As String,
                                                 ByVal RowCount As Integer) As Task(Of EndOfDaySummaryData)
    Try

      Dim sqlCmd As SqlCommand
      Dim sql As String = String.Empty
      Dim lastEndOfDayInfo As LastEndOfDayInfo

      Dim endOfDaySummary As New EndOfDaySummaryData

      sql = "Select * From BusinessDayLog Where "

      If IsCurrentBusinessDay Then
        lastEndOfDayInfo = Await ManagerEndOfDay.GetLastEndOfDay()
        ' The strict greater-than leaves out the entry stamped exactly at the last end-of-day
        ' time.
        sql &= "TimeDateStamp >  '" & DateTimeHelpers.StandardDate(lastEndOfDayInfo.LastEndOfDayDate) & "' "
      Else
        ' Both range bounds are inserted as given, with no quotes added here.
        sql &= "TimeDateStamp Between " & SummaryDates.strStartDateUS & " And " & SummaryDates.strEndDateUS & " "
      End If

      sql &= Filters

      If RowCount > 0 Then sql = sql.Replace("* ", "Top " & RowCount.ToString & " * ")

      endOfDaySummary.Sql = sql

      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        sqlCmd = New SqlCommand(sql, sqlConn)
        Using sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
          Dim i As Integer = 0

          While Await sqlDr.ReadAsync()
            Dim endOfDaySummaryInfo As New EndOfDaySummaryInfo
            i += 1
            With endOfDaySummaryInfo
              .LogId = DbHelpers.IntOrDefault(sqlDr("LogId"))
              .UserId = DbHelpers.IntOrDefault(sqlDr("UserId"))
              .TextReport = DbHelpers.StringOrDefault(sqlDr("TextReport"))
              .HistoricalNotes = DbHelpers.StringOrDefault(sqlDr("HistoricalNotes"))
              ' HistoricalNotesText receives the same string as HistoricalNotes.
              .HistoricalNotesText = .HistoricalNotes
              .WeatherImageId = DbHelpers.IntOrDefault(sqlDr("WeatherImageId"))
              .TemperatureID = DbHelpers.IntOrDefault(sqlDr("TemperatureID"))
              .SpecialEventId = DbHelpers.IntOrDefault(sqlDr("SpecialEventId"))
              .Void = DbHelpers.BoolOrDefault(sqlDr("Void"))
              .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr("TimeDateStamp"), Now)
            End With

            endOfDaySummary.Data.Add(endOfDaySummaryInfo)

            If RowCount > 0 Then
              ' RowCount 3 ends the loop after the third entry; zero or less reads every row.
              If i >= RowCount Then Exit While
            End If
          End While

          sqlCmd.Dispose()
          sqlDr.Close()
        End Using
        sqlConn.Close()
        sqlConn.Dispose()
      End Using

      ' The list is returned only after the reader and connection have been closed.
      Return endOfDaySummary
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Nothing marks failure to the caller.
      Return Nothing
    End Try
  End Function

End Class
