' Fetches the Uber Eats integration configuration as one JSON string from the ubereats endpoint,
' whose last path segment comes from GetAsyncMethodName. Any failure is logged and the literal
' "error" is returned instead.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Threading.Tasks
Imports System.Web

Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers


Partial Public Class Repository

    Public Async Function UberEatsGetIntegrationConfig() As Task(Of String)

        Try

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "ubereats/" + GetAsyncMethodName())
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using jreader = New JsonTextReader(reader)

                        Return serializer.Deserialize(Of String)(jreader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers detect failure by comparing the result against this literal.
            Return "error"
        End Try

    End Function


End Class
