' Loads mini report text from the server into SelectedMiniReport, either for a clicked report or
' for the first entry in ManagerReportsList; errors are logged.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Partial Public Class ManagerViewModel

    Private Async Function MiniReportButtonClicked(ReportId As Int32) As Task
        Try


            SelectedMiniReport.ReportId = ReportId

            ' The report covers the last seven days, from DateAdd("d", -7, Now) up to the current
            ' time.
            SelectedMiniReport.ReportText = Await HttpClient.GetMiniReportText(ReportId, DateAdd("d", -7, Now).ToString, Now.ToString, Now.ToString, VatTax, True, True)


        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function SelectFirstMiniReport() As Task
        Try
            If ManagerReportsList.Count > 0 Then
                Await MiniReportButtonClicked(ManagerReportsList.Select(Function(x) x.ReportId).FirstOrDefault)
            End If
        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
