' Calls the server's quickbooksodbc endpoints over HTTP: one checks by id whether an
' inventory-received record exists, the other posts a SaveInventoryReceivedDTO as JSON. Both build
' the endpoint path from BaseAddress, the quickbooksodbc segment and the value of
' GetAsyncMethodName(), then read a JSON Boolean from the response stream. They differ on failure:
' the lookup logs and rethrows, while the save logs and hands back False.
#If NETFX_CORE Then
Imports Windows.Web.Http
Imports Windows.Web.Http.Headers
#Else
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
#End If

Imports System.Text
Imports System.IO

Imports LormeTia

Partial Public Class Repository

    Public Async Function QuickBooksInventoryReceivedExists(ByVal id As String) As Task(Of Boolean)

        Try

            ' The id goes into the query string unchanged, so an id of 42 gives a URL ending in
            ' ?id=42.
            Dim parms As String = "id=" & id
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooksodbc/" & GetAsyncMethodName() & "?" & parms)
                response.EnsureSuccessStatusCode()
                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Boolean)(reader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' The error is logged and rethrown, so a failed lookup is not read as not existing.
            ErrorLog.WriteErrorLog(ex)
            Throw
        End Try

    End Function


    Public Async Function SaveQuickBooksInventoryReceived(ByVal dto As QuickBooksOdbc.DTO.SaveInventoryReceivedDTO) As Task(Of Boolean)

        Try

            Dim myContent = JsonConvert.SerializeObject(dto)

            Dim content = New StringContent(myContent, Encoding.UTF8, "application/json") ' CONTENT-TYPE header
            Using response = Await Me.HttpClient.PostAsync(Me.BaseAddress & "quickbooksodbc/" & GetAsyncMethodName(), content)
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            Return Me.serializer.Deserialize(Of Boolean)(reader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' No Return follows on this path, so the function ends with False, the default Boolean
            ' value.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

End Class
