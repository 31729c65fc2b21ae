' Posts a StoreMessage as UTF-8 JSON to the callcenter InsertStoreMessage endpoint and reads back
' one integer from the JSON reply. It uses the HttpClient, BaseAddress and serializer that the
' partial class shares.
Imports System.Text
Imports Newtonsoft
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers.ErrorLog

Partial Public Class Repository
    Public Async Function InsertStoreMessage(ByVal storeMessage As StoreMessage) As Task(Of Integer)
        Dim result As Integer

        Try
            Dim jsonValue = JsonConvert.SerializeObject(storeMessage)
            Dim content As New Net.Http.StringContent(jsonValue, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "callcenter/InsertStoreMessage", content)
            ' A non-success status throws here, so it is handled by the same catch as network and
            ' parse errors.
            response.EnsureSuccessStatusCode()

            Using s = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(s)
                    Using jreader = New JsonTextReader(sr)
                        result = serializer.Deserialize(Of Integer)(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' Failures become 0, which callers cannot tell apart from a server reply of 0.
            result = 0
        End Try

        Return result
    End Function
End Class
