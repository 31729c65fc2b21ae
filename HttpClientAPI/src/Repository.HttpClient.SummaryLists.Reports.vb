' Two report requests send an integer id as the query string "id=<id>" to a "summarylists/"
' endpoint under BaseAddress, whose last path segment comes from GetAsyncMethodName. Each reads
' the JSON body as a single string through the shared serializer. Any exception, including a
' non-success status, is logged through WriteErrorLog and turned into the literal text "error", so
' a report whose body is that same text cannot be told apart from a failure.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Net.Http
Imports SettingsHelpers
Imports System.Net.Http.Headers
Imports LormeTia

Partial Public Class Repository

    Public Async Function DrawerResetReport(id As Integer) As Task(Of String)

        Try

            Dim requestMessage = "id=" & id

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "summarylists/" + GetAsyncMethodName() + "?" + requestMessage)
            ' A non-2xx status throws here, so the catch returns "error" instead of reading an
            ' error body.
            response.EnsureSuccessStatusCode()

            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New StreamReader(responseStream)
                    Using reader As JsonReader = New JsonTextReader(streamReader)
                        ' The body must be a JSON string literal; the three Using blocks dispose
                        ' reader, stream reader and stream as the Return leaves them.
                        Return serializer.Deserialize(Of String)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return "error"
        End Try
    End Function

    Public Async Function EndOfDayReport(id As Integer) As Task(Of String)

        Try

            ' For example, id 42 yields "id=42", appended after "?" below.
            Dim requestMessage = "id=" & id

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "summarylists/" + GetAsyncMethodName() + "?" + requestMessage)
            response.EnsureSuccessStatusCode()

            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New StreamReader(responseStream)
                    Using reader As JsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of String)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return "error"
        End Try
    End Function
End Class
