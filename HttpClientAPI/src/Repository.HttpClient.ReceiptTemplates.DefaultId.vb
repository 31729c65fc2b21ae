' Asks the web API for the default receipt template id that matches a local template id, and
' returns 0 after logging any failure.
Imports System.Net.Http
Imports System.Threading.Tasks
Imports LormeTia
Imports SettingsHelpers
Imports Newtonsoft.Json

Partial Public Class Repository

    Public Async Function GetDefaultReceiptTemplateId(localTemplateId As Integer) As Task(Of Integer)

        Try

            ' For localTemplateId 7 the request ends with
            ' GetDefaultReceiptTemplateId?localTemplateId=7, and an Integer needs no URL encoding.
            Dim data As String = "localTemplateId=" & localTemplateId
            Dim respo = Await HttpClient.GetAsync(BaseAddress & "receipttemplates/GetDefaultReceiptTemplateId?" & data)
            respo.EnsureSuccessStatusCode
            Using myStream = Await respo.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(myStream)
                    Using jr As New JsonTextReader(sr)
                        Dim result = serializer.Deserialize(Of Integer)(jr)
                        Return result
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

        ' This 0 cannot be told apart from an id of 0 sent by the API.
        Return 0
    End Function


End Class
