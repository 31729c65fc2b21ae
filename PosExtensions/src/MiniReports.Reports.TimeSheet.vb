' Builds a plain-text time sheet report grouped by each enabled permission, listing every matching
' shift with its employee, hours and breaks, and ending with a grand total. An outer reader walks
' the permissions on one connection while, for each permission, an inner query on a second
' connection returns that permission's shifts ordered by last name. For each shift the breaks are
' loaded, shift minutes are computed (minus closed breaks when deduction is on), and lines are
' appended to one growing text. Minutes from closed shifts are summed across the whole report and
' turned into hours at the end.
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.Utilities
Imports LormeTia
Imports LormeTia.Enums
Imports PosExtensions.Common
Imports PosExtensions.TimeClock.TimeClock

Partial Public Class MiniReports


  ''' <summary>
  ''' The US date strings are inserted into the SQL text exactly as passed, so they must already
  ''' form valid SQL date expressions; the local strings are only used for the printed range.
  ''' </summary>
  Public Shared Async Function TimeSheetReport(managerReport As Boolean, strStartDateUS As String, strEndDateUS As String, strStartDateLocal As String, strEndDateLocal As String, vatTax As Boolean, miniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)
    Dim conn As SqlConnection = Nothing
    Dim conn2 As SqlConnection = Nothing
    Dim dr As SqlDataReader = Nothing
    Dim dr2 As SqlDataReader = Nothing
    Try
      Dim cmd As New SqlCommand()
      Dim sSql As String = String.Empty
      Dim sSql2 As String = String.Empty
      ' The text starts with a carriage return; vbCr separates lines within a block while
      ' Environment.NewLine ends each shift block.
      Dim ReportText As String = vbCr
      Dim breakTotalMinutes As Integer
      Dim bTotalHours As Double = 0
      Dim shiftMinutes As Integer
      Dim breakMinutesSum As Integer
      Dim bonusPayRecord As Boolean = False
      Dim shiftLength As String
      Dim shiftEnd As String
      Dim bonusTitle As String
      Dim l As List(Of TimeSheetBreak)
      Dim breakTotalHours As Double
      ' The summary note below needs both settings, whereas the subtraction inside the shift loop
      ' depends on TimeClockDeductBreaks alone.
      Dim hoursMinusBreaks As Boolean = Await GetBool("TimeClockBreaksEnabled", False)
      Dim deductBreaks As Boolean = Await GetBool("TimeClockDeductBreaks", False)
      Dim SummaryTotal As String

      ' Manager reports omit the printed date range.
      If managerReport = False Then
        ReportText = ReportText & Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)
      End If
      If hoursMinusBreaks And deductBreaks Then
        SummaryTotal = " " & Await _translations.TranStr(eScreenID.MiniReports, "Breaks are deducted from total hours") & Environment.NewLine
        ReportText += MiniReportFormat.CenterLineRpt(SummaryTotal, 40)
      End If

      sSql = "Select PermissionId, Permission From Permissions Where Disable = 0 Order By Permission Asc"
      conn = New SqlConnection(ConnectionString.ConnString(False))
      conn.Open()
      ' A second connection is needed because the permissions reader on the first connection stays
      ' open while each inner shift query runs.
      conn2 = New SqlConnection(ConnectionString.ConnString(False))
      conn2.Open()
      cmd = New SqlCommand(sSql, conn)
      dr = Await cmd.ExecuteReaderAsync
      If dr.HasRows Then
        While dr.Read
          ' Set per permission so the permission heading is printed only before its first shift;
          ' it is cleared after each shift, and permissions with no shifts print no heading.
          bonusPayRecord = True
          If managerReport = False Then
            sSql2 = "Select TimeSheet.TimeSheetId, TimeSheet.UserId, TimeSheet.ShiftStart, TimeSheet.ShiftEnd FROM Users " _
                & "INNER JOIN TimeSheet ON Users.UserId = TimeSheet.UserId WHERE " _
                & "(TimeSheet.ShiftStart >= " & strStartDateUS & " And TimeSheet.ShiftStart<= " _
                & strEndDateUS & ") And (TimeSheet.PermissionId = " & dr("PermissionId").ToString & " " _
                & ") " _
                & "ORDER BY Users.LastName;"
          Else
            ' Manager variant: shifts starting strictly after the start date, or still open, with
            ' no upper date bound.
            sSql2 = "Select TimeSheet.TimeSheetId, TimeSheet.UserId, TimeSheet.ShiftStart, TimeSheet.ShiftEnd FROM Users " _
                                        & "INNER JOIN TimeSheet ON Users.UserId = TimeSheet.UserId WHERE " _
                                        & "(TimeSheet.ShiftStart > " & strStartDateUS & " Or TimeSheet.ShiftEnd Is Null) And (TimeSheet.PermissionId = " & dr("PermissionId").ToString & " " _
                                        & ") " _
                                        & "ORDER BY Users.LastName"
          End If
          dr2 = Await New SqlCommand(sSql2, conn2).ExecuteReaderAsync
          If dr2.HasRows Then
            While dr2.Read
              Try

                If managerReport = False Then
                  shiftLength = Convert.ToDateTime(dr2("ShiftStart")).ToShortDateString & " " & Convert.ToDateTime(dr2("ShiftStart")).ToShortTimeString
                Else
                  shiftLength = Convert.ToDateTime(dr2("ShiftStart")).ToShortDateString
                End If

                l = Await GetTimeSheetBreaks(CType(dr2("TimeSheetId"), Integer))
                breakTotalMinutes = 0
                breakMinutesSum = 0
                ' Only breaks that have ended count toward the deduction; for example 10:00-10:15
                ' and 12:00-12:30 give 45 minutes, while an open break adds nothing.
                For Each x In l.Where(Function(y) y.BreakEnd.HasValue)
                  breakMinutesSum += Convert.ToInt32(DateDiff("n", Convert.ToDateTime(x.BreakStart),
                          Convert.ToDateTime(x.BreakEnd)))
                Next
                If IsDBNullStd(dr2("ShiftEnd")) = False Then
                  shiftEnd = "-" & Convert.ToDateTime(dr2("ShiftEnd")).ToShortTimeString
                  Try
                    ' Example: 09:00 to 17:30 is 510 minutes; with deduction on and 45 break
                    ' minutes this becomes 465, shown as 7.75 Hrs.
                    shiftMinutes = Convert.ToInt32(DateDiff("n", Convert.ToDateTime(dr2("ShiftStart")),
                        Convert.ToDateTime(dr2("ShiftEnd"))))
                    If deductBreaks Then shiftMinutes = shiftMinutes - breakMinutesSum
                  Catch exSL As Exception
                  End Try
                  ' Despite its name, bTotalHours accumulates minutes; it is converted to hours
                  ' only for the final total, and open shifts add nothing.
                  bTotalHours = bTotalHours + shiftMinutes
                  bonusTitle = FormatNumber(shiftMinutes / 60, 2) & " " & Await _translations.TranStr(eScreenID.MiniReports, "Hrs")
                Else
                  shiftEnd = String.Empty
                  bonusTitle = Await _translations.TranStr(eScreenID.MiniReports, "Still Working")
                End If
                If bonusPayRecord = True Then
                  ReportText = ReportText & vbCr & vbCr & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.MiniReports, Convert.ToString(dr("Permission"))), 40)
                End If
                ' The name is cut to 16 characters; the right column shows either the shift hours
                ' or "Still Working".
                ReportText = ReportText & vbCr & MiniReportFormat.ExpandLineRpt(" " & Left(Await UserFullNameFirstLast(Convert.ToInt32(dr2("UserId"))), 16) & " (User #" & dr2("UserId").ToString & ")", bonusTitle) & vbCr
                ReportText = ReportText & MiniReportFormat.ExpandLineRpt(" " & shiftLength & shiftEnd, "")

                ' Every break is listed, ended ones with their duration and open ones as "On Break
                ' Since" with only a start time.
                For Each rec In l
                  breakTotalMinutes = CType(DateDiff(DateInterval.Minute, Convert.ToDateTime(rec.BreakStart),
                          Convert.ToDateTime(rec.BreakEnd)), Integer)
                  ' Rounded to two decimals via FormatNumber and parsed back, so 20 minutes shows
                  ' as 0.33.
                  breakTotalHours = Convert.ToDouble(FormatNumber(breakTotalMinutes / 60, 2))

                  If rec.BreakEnd IsNot Nothing Then
                    ReportText = ReportText & vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.MiniReports, "Break") & " " & Convert.ToDateTime(rec.BreakStart).ToShortTimeString & "-" & Convert.ToDateTime(rec.BreakEnd).ToShortTimeString, CStr(breakTotalHours) & " Hrs")
                  Else
                    ReportText = ReportText & vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.MiniReports, "On Break Since") & " " & Convert.ToDateTime(rec.BreakStart).ToShortTimeString, "")
                  End If

                Next
                ReportText = ReportText & Environment.NewLine
                bonusPayRecord = False

              Catch ex As Exception
                ' A failing shift is logged and skipped, so the rest of the report is still built.
                ErrorLog.WriteErrorLog(ex, "TimeSheetReport")
              End Try
            End While
          End If

          ' The inner reader must be closed before the next permission's query runs on the same
          ' connection.
          dr2.Close()
        End While
      End If
      dr.Close()
      cmd.Dispose()
      conn.Close()
      conn.Dispose()
      conn2.Close()
      conn2.Dispose()
      ' Example: 465 plus 480 minutes is 945, printed as 15.75 Hrs.
      Dim bonusLabel As String = FormatNumber((bTotalHours / 60), 2) & " " & Await _translations.TranStr(eScreenID.MiniReports, "Hrs")
      ReportText = ReportText & Environment.NewLine & Environment.NewLine & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.MiniReports, "Report Total"), bonusLabel)
      ReportText = ReportText & Environment.NewLine & Environment.NewLine
      ' Sql carries only the last inner query built, and stays empty when no permission rows
      ' exist.
      Dim bonusReportInfo As New MiniReportInfo With {.Sql = sSql2, .ReportText = ReportText}
      Return bonusReportInfo
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex, "TimeSheetReport")
      Return Nothing
    Finally
      ' Runs on both success and failure; the null checks cover a failure before the objects were
      ' created, and closing an already closed reader has no effect.
      dr?.Close()
      dr2?.Close()
      conn?.Dispose()
      conn2?.Dispose()
    End Try
  End Function

End Class
