' Posts an SmsLogInfo as JSON to the sms endpoint named by GetAsyncMethodName() and returns the
' Boolean the server sends back, while any error is logged and reported as False.
#If NETFX_CORE Then
Imports Windows.Web.Http
Imports Windows.Web.Http.Headers
#Else
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
#End If

Imports LormeTia

Imports System.Text
Imports System.IO

Partial Public Class Repository

    Public Async Function SaveSmsLog(ByVal smsLogInfo As SmsLogInfo) As Task(Of Boolean)

        Try

            Dim myContent = JsonConvert.SerializeObject(smsLogInfo)

            Dim content = New StringContent(myContent, Encoding.UTF8, "application/json") ' CONTENT-TYPE header
            Using response = Await Me.HttpClient.PostAsync(Me.BaseAddress & "sms/" & GetAsyncMethodName(), content)
                ' A non-success status throws into the Catch, so a result of False means either
                ' that the server replied false or that the request failed.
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
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

End Class
