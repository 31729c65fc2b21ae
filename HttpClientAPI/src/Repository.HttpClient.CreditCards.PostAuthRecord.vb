' Requests the post-authorization record number for an order from the authorization number and the
' previous record number, all passed as query parameters of a GET, and returns the JSON string
' reply or "error".
Imports System.IO
Imports System.Net.Http
Imports SettingsHelpers
Imports LormeTia
Imports Newtonsoft.Json

Partial Public Class Repository

    Public Async Function DatacapGetPostAuthRecordNumber(orderId As Integer, txAuthNo As String, originalRecordNumber As String) As Task(Of String)
        Try
            Dim body As String
            ' Only the two text values are escaped. For example, orderId 42, txAuthNo "A 1" and
            ' record "R9" give orderId=42&txAuthNo=A+1&originalRecordNumber=R9.
            body = "orderId=" & orderId
            body += "&txAuthNo=" + System.Net.WebUtility.UrlEncode(txAuthNo)
            body += "&originalRecordNumber=" + System.Net.WebUtility.UrlEncode(originalRecordNumber)
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "creditcards/DatacapGetPostAuthRecordNumber?" + body)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of String)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "error"
        End Try
    End Function

End Class
