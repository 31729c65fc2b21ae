' Builds a plain-text mini report of granted permission overrides and returns it together with a
' matching SQL filter string. The async function picks one of two filters: a date range for the
' regular report, or unarchived entries for the manager report. Rows are loaded through the entity
' context. For each row, the requesting and granting users are looked up, and four padded lines
' are appended to the report text. Any exception is logged and yields Nothing instead of a report.
Imports System.Data.Entity
Imports LormeTia
Imports LormeTia.Enums
Imports PosExtensions.MiniReports._miniReportHelpers
Imports SettingsHelpers.ErrorLog
Imports PosExtensions.Common
Imports PosExtensions.TranslationExtensions

Partial Public Class MiniReports

#Region "Permission Overrides Log"
    ''' <summary>
    ''' managerReport selects both the row filter and the timestamp format; startDate and endDate
    ''' are read only when it is False, and then they must convert with CDate.
    ''' </summary>
    Public Shared Async Function PermissionOverridesLog(managerReport As Boolean, startDate As String, endDate As String) As Task(Of MiniReportInfo)
        Try
            Dim sql As String = "Select * From PermissionOverridesLog "
            ' The text always starts with a carriage return; only the non-manager report adds the
            ' date-range header after it.
            Dim report = vbCr
            If managerReport = False Then
                report &= Await PrintDateRange(startDate, endDate)
                ' The dates go into this SQL text exactly as passed in; the string is only
                ' returned in the result, while the rows come from the LINQ query below.
                sql &= "Where IsGranted = 1 And TimeStamp Between " & startDate & " And " & endDate
            Else
                sql &= "Where IsGranted = 1 And Archived = 0"
            End If
            Using dbE As New AppDBContext
                Dim perOrders As List(Of PermissionOverridesLogInfo)
                If managerReport = False Then
                    ' Both bounds are inclusive, matching the Between in the SQL text.
                    perOrders = Await dbE.PermissionOverridesLog.Where(Function(x) x.IsGranted AndAlso
                                                             x.TimeStamp >= CDate(startDate) AndAlso
                                                             x.TimeStamp <= CDate(endDate)).ToListAsync
                Else
                    perOrders = Await dbE.PermissionOverridesLog.Where(Function(x) x.IsGranted AndAlso
                                                             x.Archived = False).ToListAsync
                End If
                If perOrders.Count > 0 Then
                    Dim requestedByLabel = Await _translations.TranStr(eScreenID.PermissionOverridesLogrpt, "REQUESTED BY")
                    Dim grantedByLabel = Await _translations.TranStr(eScreenID.PermissionOverridesLogrpt, "GRANTED BY")
                    Dim posLabel = Await _translations.TranStr(eScreenID.PermissionOverridesLogrpt, "POS STATION")
                    For Each plo In perOrders
                        ' There are two user lookups per override; a user that is not found leaves
                        ' its name blank rather than raising an error.
                        Dim empData = Await dbE.Users.Where(Function(x) x.UserId = plo.UserId).FirstOrDefaultAsync
                        Dim MgrData = Await dbE.Users.Where(Function(x) x.UserId = plo.OverrideUserId).FirstOrDefaultAsync
                        Dim per = mSplitString.SplitString(StringOrDefault(plo.PermissionName, "")).ToUpper
                        Dim requestedBy As String = ""
                        Dim grantedBy As String = ""
                        If empData IsNot Nothing Then
                            requestedBy = empData.LastName & " " & empData.FirstName
                        End If
                        If MgrData IsNot Nothing Then
                            grantedBy = MgrData.LastName & " " & MgrData.FirstName
                        End If
                        Dim dte = plo.TimeStamp
                        Dim pos = plo.PosStationId
                        ' The manager report shows only the time of day, for example "2:05 PM";
                        ' otherwise CStr gives the full date and time.
                        report &= Environment.NewLine & MiniReportFormat.ExpandLineRpt(" " & per, If(managerReport, dte.ToString("h:mm tt"), CStr(dte)))
                        report &= Environment.NewLine & MiniReportFormat.ExpandLineRpt(" " & posLabel, pos.ToString)
                        report &= Environment.NewLine & MiniReportFormat.ExpandLineRpt(" " & requestedByLabel, requestedBy)
                        report &= Environment.NewLine & MiniReportFormat.ExpandLineRpt(" " & grantedByLabel, grantedBy)
                        report &= Environment.NewLine
                    Next
                Else
                    report &= MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.PermissionOverridesLogrpt, "NO PERMISSION OVERRIDES FOUND"), 40)
                End If
            End Using
            Return New MiniReportInfo With {.Sql = sql, .ReportText = report}
        Catch ex As Exception
            ex.WriteErrorLog("PermissionOverridesLog")
            ' Callers receive Nothing on any failure and must check for it before reading Sql or
            ' ReportText.
            Return Nothing
        End Try
    End Function
#End Region

End Class
