Imports System.Threading.Tasks
Imports LormeTia
Imports SettingsHelpers
Imports System.IO
Imports Newtonsoft.Json

Partial Public Class Repository
    ''' <summary>
    ''' Fetches the SMS log for the given date range. Any failure is logged and yields an empty
    ''' list, so callers never get Nothing from this method.
    ''' </summary>
    Public Async Function GetSmsLog(startDate As DateTime, endDate As DateTime) As Task(Of IEnumerable(Of SmsLogInfo))
        Try
            ' The dates go in through VB's default Date-to-String conversion, so the server has to
            ' parse that text form.
            Dim query = "startDate=" & startDate
            query += "&endDate=" & endDate

            Dim response = Await Me.HttpClient.GetAsync(baseAddress & "sms/" & GetAsyncMethodName(NameOf(GetSmsLog)) & "?" & query)
            ' A non-success status throws here and ends in the catch below.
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
            Return New List(Of SmsLogInfo)
        End Try
    End Function
End Class
