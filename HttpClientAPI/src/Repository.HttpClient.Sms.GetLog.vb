' Requests the SMS log for a date range from the "sms" endpoint. It uses the same pattern of GET,
' streamed JSON and logging with a fallback, and returns an empty list on any failure.
Imports System.Threading.Tasks
Imports System.Globalization
Imports LormeTia
Imports SettingsHelpers
Imports System.IO
Imports Newtonsoft.Json

Partial Public Class Repository
    Public Async Function GetSmsLog(startDate As DateTime, endDate As DateTime) As Task(Of IEnumerable(Of SmsLogInfo))
        Try
            ' The dates go in as invariant sortable text, escaped for the query string, so the server
            ' parses the same form whatever the client culture.
            Dim query = "startDate=" & Uri.EscapeDataString(startDate.ToString("s", CultureInfo.InvariantCulture))
            ' The "s" format carries no offset or DateTimeKind, so both bounds reach the server as
            ' bare "yyyy-MM-ddTHH:mm:ss" text.
            query += "&endDate=" & Uri.EscapeDataString(endDate.ToString("s", CultureInfo.InvariantCulture))

            ' The path segment is derived from NameOf(GetSmsLog), so renaming this method changes
            ' the requested URL.
            Dim response = Await Me.HttpClient.GetAsync(baseAddress & "sms/" & GetAsyncMethodName(NameOf(GetSmsLog)) & "?" & query)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of SmsLogInfo))(jsonReader)
                    End Using
                End Using
            End Using
        Catch x As Exception
            ErrorLog.WriteErrorLog(x, NameOf(GetSmsLog))
            ' An empty list lets callers enumerate without a null check, but it also hides whether
            ' the request failed.
            Return New List(Of SmsLogInfo)
        End Try
    End Function
End Class
