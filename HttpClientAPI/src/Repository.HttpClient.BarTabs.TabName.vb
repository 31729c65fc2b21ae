' Fetches one bar tab's name from the web service by its id. If the request, the status check or
' the JSON read fails, it logs the exception and returns the text "error" instead.
Imports LormeTia

Partial Public Class Repository
    Public Async Function GetBarTabName(barTabId As Integer) As Task(Of String)
        Dim barTabName As String
        Try
            ' For barTabId 42 the query becomes "barTabId=42", because the & operator converts the
            ' Integer to text.
            Dim parameters = "barTabId=" & barTabId
            Using response = Await HttpClient.GetAsync(BaseAddress & "bartabs/GetBarTabName?" + parameters)
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using sr = New IO.StreamReader(stream)
                        Using jsonTextReader = New Newtonsoft.Json.JsonTextReader(sr)
                            ' The body must be a JSON string; any other JSON shape throws and ends
                            ' in "error".
                            barTabName = serializer.Deserialize(Of String)(jsonTextReader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            barTabName = "error"
        End Try
        Return barTabName
    End Function
End Class
