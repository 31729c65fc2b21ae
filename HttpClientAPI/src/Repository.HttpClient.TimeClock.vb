' Asks the timeclock endpoint for a user's current timesheet status, passing the user id in the
' query string. A failed request or parse is logged and yields Nothing, so callers must check for
' Nothing before using the result.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

#Region "HttpClient Call TimeClock Endpoints"

    Public Async Function UserTimeClockStatus(userId As Integer) As Task(Of TimeSheet)
        Dim data As TimeSheet
        Try
            Dim args As String = "userId=" & userId
            ' The route is fixed text here rather than built from GetAsyncMethodName; for example
            ' userId 7 requests "timeclock/UserTimeClockStatus?userId=7".
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "timeclock/UserTimeClockStatus?" & args)
            response.EnsureSuccessStatusCode()
            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(responseStream)
                    Using js As JsonTextReader = New JsonTextReader(reader)
                        data = serializer.Deserialize(Of TimeSheet)(js)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            data = Nothing
        End Try

        Return data
    End Function

#End Region
End Class
