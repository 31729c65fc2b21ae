' Sends a parameterless GET to the server's utilities endpoint, asking it to run a database
' update, and returns the number of scripts that the server reports it ran.
#If NETFX_CORE Then
Imports Windows.Web.Http
Imports Windows.Web.Http.Headers
#Else
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports System.Data.SqlClient
#End If
Imports System.IO

Partial Public Class Repository


    ''' <summary>
    ''' Force a database update. Returns the number of scripts run.
    ''' </summary>
    ''' <returns></returns>
    Public Async Function ForceDatabaseUpdate() As Task(Of Integer)

        Try

            Dim url As String = BaseAddress & "utilities/forcedatabaseupdate"
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(url)
                ' A status error thrown here is caught below and turned into -1.
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Integer)(reader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' -1 marks failure and stays apart from a valid result of 0 scripts run.
            Return -1
        End Try

    End Function

End Class
