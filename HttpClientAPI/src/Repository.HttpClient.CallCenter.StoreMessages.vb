' Fetches store messages with a GET to callcenter/GetStoreMessagesAtPos and reads the JSON body
' straight from the response stream with the shared serializer. Errors are logged and replaced by
' an empty list.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Net.Http
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository
    Public Async Function GetStoreMessagesAtPos() As Task(Of IEnumerable(Of StoreMessage))
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress + "callcenter/GetStoreMessagesAtPos")
            ' A non-success status throws here and reaches the catch, so an error body is never
            ' deserialized.
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using reader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of StoreMessage))(reader)
                    End Using
                End Using
            End Using
        Catch e As Exception
            ErrorLog.WriteErrorLog(e, "GetStoreMessagesAtPos")
            Return New List(Of StoreMessage)
        End Try
    End Function
End Class
