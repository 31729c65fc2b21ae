' Posts a log record as JSON to a route under sevenshifts/ and returns the server's boolean reply.
' On failure it logs and returns False.
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports System.Threading.Tasks
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository

   Public Async Function SaveSevenShiftsLog(sevenShiftsLogInfo As SevenShiftsLogInfo) As Task(Of Boolean)

      Try
         Dim jsonStr = JsonConvert.SerializeObject(sevenShiftsLogInfo)
         Dim content = New StringContent(jsonStr, Encoding.UTF8, "application/json")

         ' The final path segment is whatever GetAsyncMethodName returns, so the route depends on
         ' that helper rather than on a fixed string.
         Dim response = Await HttpClient.PostAsync(BaseAddress + "sevenshifts/" + GetAsyncMethodName(), content)

         response.EnsureSuccessStatusCode()

         Using stream = Await response.Content.ReadAsStreamAsync()
            Using reader = New StreamReader(stream)
               Using jsonReader = New JsonTextReader(reader)
                  Return serializer.Deserialize(Of Boolean)(jsonReader)
               End Using
            End Using
         End Using

      Catch ex As Exception
         SettingsHelpers.ErrorLog.WriteErrorLog(ex)
         ' False covers both a reply of false from the server and any logged failure, including a
         ' non-success status, so callers cannot tell the two apart.
         Return False
      End Try
   End Function


End Class
