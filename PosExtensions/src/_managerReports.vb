' Reads and updates rows of the EndOfDayReports table, and passes mini report text requests on to
' MiniReportsManagerScreen. Each method opens its own connection or helper call, so the methods
' keep no shared state and can be called in any order. Both list readers run the same base query,
' sorted by ButtonPosition. Failures are logged through ErrorLog and turned into sentinel returns
' ("error", Nothing or False) instead of exceptions, so callers must check for those values.
Imports System.Data.SqlClient
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Common

Public Class _managerReports

#Region "MINI REPORT STUFF"
    ''' <summary>
    ''' Builds a MiniReportsManagerScreen from the header text and returns its report text for
    ''' reportId and vatTax. Any exception is logged, and the literal string "error" comes back in
    ''' place of report text.
    ''' </summary>
    Public Shared Async Function GetMiniReportText(reportId As Integer, startDate As String, endDate As String,
                                               businessDateStartTime As Date, vatTax As Boolean, managerReport As Boolean,
                                               miniReportHeaderText As MiniReportHeaderText) As Task(Of String)
        Try
            Dim mngRepScrn As New MiniReportsManagerScreen(miniReportHeaderText)
            Return Await mngRepScrn.GetReportManager(reportId, vatTax)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetMiniReportText))
            Return "error"
        End Try

    End Function

#End Region

    Public Shared Async Function GetEndOfDayReportsList(includeAll As Boolean) As Task(Of IEnumerable(Of EndOfDayReport))
        Try
            Dim endOfDayReportList = New List(Of EndOfDayReport)

            ' The base filter hides disabled rows and two named reports, and sorts by
            ' ButtonPosition so the list order follows the button layout.
            Dim sqlStr As String = "Select * From EndOfDayReports Where (Disable = 0) And (ReportName <> 'Server Sales Report') And (ReportName <> 'Driver Liability Report') Order By ButtonPosition Asc"
            If includeAll = True Then
                ' Dropping this exact substring leaves "Where  (ReportName <> ...", which is still
                ' valid SQL, so disabled rows come back while both name exclusions stay. If the
                ' base string is reworded, this Replace silently matches nothing.
                sqlStr = sqlStr.Replace("(Disable = 0) And", "")
            End If

            Using connL As New SqlConnection(ConnectionString.ConnString(False))
                connL.Open()
                Using comL As New SqlCommand(sqlStr, connL)
                    Using dr As SqlDataReader = Await comL.ExecuteReaderAsync()

                        Do While Await dr.ReadAsync()

                            Dim tmpReport As New EndOfDayReport()


                            ' Null columns fall back to 0 or a placeholder name. The stored name
                            ' "Low Inventory (Estimate)" is then shown as "Inventory Low Stock".
                            tmpReport.MiniReportId = DbHelpers.IntOrDefault(dr("MiniReportId"), 0)
                            tmpReport.ReportId = DbHelpers.IntOrDefault(dr("ReportId"), 0)
                            tmpReport.ButtonPosition = DbHelpers.IntOrDefault(dr("ButtonPosition"), 0)
                            tmpReport.ReportName = DbHelpers.StringOrDefault(dr("ReportName"), "REPORT NAME ERROR")
                            tmpReport.ReportName = tmpReport.ReportName.Replace("Low Inventory (Estimate)", "Inventory Low Stock")
                            tmpReport.AutoPrintEndOfDay = DbHelpers.BoolOrDefault(dr("AutoPrintEndOfDay"), False)
                            tmpReport.Disable = DbHelpers.BoolOrDefault(dr("Disable"), False)


                            endOfDayReportList.Add(tmpReport)

                        Loop
                        comL.Dispose()
                        dr.Close()
                        connL.Close()
                        connL.Dispose()
                    End Using
                End Using
            End Using
            Return endOfDayReportList
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(GetEndOfDayReportsList))
            ' On failure this returns Nothing rather than an empty list, so callers must test for
            ' Nothing.
            Return Nothing
        End Try

    End Function

    Public Shared Async Function ManagerReportsList() As Task(Of IEnumerable(Of ManagerMiniReportInfo))
        Try
            Dim managerReportsListFinal As New List(Of ManagerMiniReportInfo)
            ' There is no includeAll option here, so disabled reports are always left out.
            Dim sqlStr As String = "Select * From EndOfDayReports Where (Disable = 0) And (ReportName <> 'Server Sales Report') And (ReportName <> 'Driver Liability Report') Order By ButtonPosition Asc"

            Using connL As New SqlConnection(ConnectionString.ConnString())
                connL.Open()
                Dim comL As New SqlCommand(sqlStr, connL)
                Dim dr As SqlDataReader = Await comL.ExecuteReaderAsync()

                Do While Await dr.ReadAsync()
                    Dim skipAdd As Boolean = False
                    Dim tmpReport As New ManagerMiniReportInfo
                    tmpReport.ReportId = DbHelpers.IntOrDefault(dr("ReportId"))
                    tmpReport.Description = DbHelpers.StringOrDefault(dr("ReportName"), "REPORT MISSING NAME")
                    tmpReport.Description = tmpReport.Description.Replace("Low Inventory (Estimate)", "Inventory Low Stock")
                    tmpReport.AutoPrintEndOfDay = DbHelpers.BoolOrDefault(dr("AutoPrintEndOfDay"))
                    tmpReport.Disable = DbHelpers.BoolOrDefault(dr("Disable"))

                    ' A row is skipped when its display name, after the rename, is already in the
                    ' list. Because rows arrive sorted by ButtonPosition, the lowest position
                    ' wins. For example, with "Sales" at positions 2 and 5, only the position 2
                    ' row is added.
                    For Each report In managerReportsListFinal
                        If report.Description = tmpReport.Description Then
                            skipAdd = True
                            Exit For
                        End If
                    Next
                    If skipAdd = False Then
                        managerReportsListFinal.Add(tmpReport)
                    End If
                Loop
                Await comL.DisposeAsync()
                Await dr.CloseAsync()
                Await connL.CloseAsync()
                Await connL.DisposeAsync()
            End Using

            Return managerReportsListFinal
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(ManagerReportsList))
            Return Nothing
        End Try

    End Function

    Public Shared Async Function UpdateEndOfDayReport(endOfDayReport As EndOfDayReport) As Task(Of Boolean)
        Try
            Dim ed = endOfDayReport
            ' Values are concatenated straight into the statement text. If ButtonPosition is
            ' Nothing, ?.ToString yields an empty piece and the text reads "ButtonPosition=, ",
            ' which the server rejects. Likewise, .Value on a null boolean throws. Either case
            ' ends in the Catch block and returns False.
            Dim sqlStr As String = "Update EndOfDayReports Set " +
                                     "ButtonPosition=" + ed.ButtonPosition?.ToString + ", " +
                                     "AutoPrintEndOfDay=" + Math.Abs(CInt(ed.AutoPrintEndOfDay.Value)).ToString + ", " +
                                     "Disable=" + Math.Abs(CInt(ed.Disable.Value)).ToString + " " +
                                     "Where MiniReportId = " + ed.MiniReportId.ToString
            Await mAdo.SqlExecuteAsync(sqlStr)
            ' True only means the execute call finished without throwing.
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(UpdateEndOfDayReport))
            Return False
        End Try

    End Function
End Class
