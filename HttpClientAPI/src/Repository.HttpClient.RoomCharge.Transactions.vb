' Fetches room-charge transactions with a GET whose path ends in whatever GetAsyncMethodName
' returns, deserializing the streamed JSON body into a sequence.
Imports LormeTia
Imports System.IO
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository
    Public Async Function GetCloudbedsTransactions() As Task(Of IEnumerable(Of CloudbedsTransaction))
        Try
            Using response = Await HttpClient.GetAsync(BaseAddress & "roomcharge/" & GetAsyncMethodName())
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using reader As New StreamReader(stream)
                        Using json As New JsonTextReader(reader)
                            Return serializer.Deserialize(Of IEnumerable(Of CloudbedsTransaction))(json)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Failures, including non-success status codes thrown by EnsureSuccessStatusCode, are
            ' logged and return Nothing, so callers must check for Nothing before enumerating.
            Return Nothing
        End Try
    End Function
End Class
