' Lists EndShiftLog rows as EndShiftLogInfo objects, keeping either unarchived rows or rows in a
' date range, plus the caller's Filters. A positive RowCount caps the result through a Top clause
' and by stopping the read loop. The list is returned with the SQL text in an EndShiftSummaryData,
' or Nothing when an exception has been logged.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

Partial Public Class SummaryLists


  ''' <summary>
  ''' Populate End Shift Log Summary List
  ''' </summary>
  Public Shared Async Function EndShiftLogList(ByVal IsCurrentBusinessDay As Boolean,
                                                 ByVal SummaryDates As SummaryDates,
                                                 ByVal Filters As String,
                                                 ByVal RowCount As Integer) As Task(Of EndShiftSummaryData)
    Try

      Dim sqlCmd As SqlCommand
      Dim tmp As String = String.Empty
      Dim endShiftSummary As New EndShiftSummaryData

      tmp = "Select * From EndShiftLog Where "

      If IsCurrentBusinessDay Then
        ' The current business day is chosen by the Archived flag, not by a date.
        tmp &= "Archived = 0 "
      Else
        tmp &= "TimeDateStamp Between " & SummaryDates.strStartDateUS & " And " & SummaryDates.strEndDateUS & " "
      End If

      tmp &= Filters

      ' For example, RowCount 10 turns "Select * From" into "Select Top 10 * From".
      If RowCount > 0 Then tmp = tmp.Replace("* ", "Top " & RowCount.ToString & " * ")

      ' Sql keeps the final query text, including any Top clause.
      endShiftSummary.Sql = tmp

      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        sqlCmd = New SqlCommand(tmp, sqlConn)
        Using sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
          Dim i As Integer = 0
          While Await sqlDr.ReadAsync()
            Dim endShiftLogInfo As New EndShiftLogInfo
            i += 1
            With endShiftLogInfo
              .EndShiftLogID = DbHelpers.IntOrDefault(sqlDr("EndShiftLogID"))
              .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr("TimeDateStamp"), Now)
              .ManagerID = DbHelpers.IntOrDefault(sqlDr("ManagerID"))
              .UserId = DbHelpers.IntOrDefault(sqlDr("UserId"))
              .IsDriver = DbHelpers.BoolOrDefault(sqlDr("IsDriver"))
              .TextReport = DbHelpers.StringOrDefault(sqlDr("TextReport"), String.Empty)
              .Archived = DbHelpers.BoolOrDefault(sqlDr("Archived"))
              ' TerminalId and CashDrawerId are read with 1 passed as the second argument, and
              ' TerminalId is stored as PosStationId.
              .PosStationId = DbHelpers.IntOrDefault(sqlDr("TerminalId"), 1)
              .CashDrawerId = DbHelpers.IntOrDefault(sqlDr("CashDrawerId"), 1)
              .DepositsOffset = DbHelpers.DoubleOrDefault(sqlDr("DepositsOffset"))
            End With

            endShiftSummary.Data.Add(endShiftLogInfo)

            If RowCount > 0 Then
              ' The counter stops the loop once RowCount rows have been added.
              If i >= RowCount Then Exit While
            End If
          End While

          sqlCmd.Dispose()
          sqlDr.Close()
        End Using
        sqlConn.Close()
        sqlConn.Dispose()
      End Using

      Return endShiftSummary
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Nothing marks failure to the caller.
      Return Nothing
    End Try
  End Function

End Class
