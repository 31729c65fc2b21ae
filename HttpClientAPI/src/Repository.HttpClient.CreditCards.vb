' Fetches the signature slip notes for one order from the web API and deserializes the JSON body
' into a list of strings; any exception is logged and an empty list is returned instead.
Imports System.Net.Http
Imports System.Threading.Tasks
Imports LormeTia
Imports SettingsHelpers
Imports Newtonsoft.Json

Partial Public Class Repository

    Public Async Function OrderNotesSignatureSlips(orderId As Integer) As Task(Of IEnumerable(Of String))

        Try
            Dim data As String = "orderId=" & orderId
            Dim respo = Await HttpClient.GetAsync(BaseAddress & "creditcards/OrderNotesSignatureSlips?" & data)
            respo.EnsureSuccessStatusCode
            Using myStream = Await respo.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(myStream)
                    Using jr As New JsonTextReader(sr)
                        Dim result = serializer.Deserialize(Of IEnumerable(Of String))(jr)
                        ' Returning inside the Using blocks still disposes the JSON reader, stream
                        ' reader and stream.
                        Return result
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' A non-success status makes EnsureSuccessStatusCode throw, so it also ends up here.
            ErrorLog.WriteErrorLog(ex)
        End Try

        Return New List(Of String)
    End Function

End Class
