' Fetches the current balance of one customer account from the web API as a number. It issues a
' GET to the customeraccounts/CustomerAccountBalance route under BaseAddress, with the account id
' in the query string. It then streams the JSON body through the shared serializer. Any failure is
' logged and turned into a balance of 0.
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports SharedMethods
Imports SharedMethods.ExtensionMethods
Imports SettingsHelpers
Imports LormeTia
Imports System.Threading.Tasks
Imports System.IO

Partial Public Class Repository

    Public Async Function CustomerAccountBalance(ByVal customerAccountId As Integer) As Task(Of Double)
        Try
            ' An Integer needs no URL escaping, so it is concatenated directly: 42 gives
            ' "customerAccountId=42".
            Dim urlParams As String = "customerAccountId=" & customerAccountId

            Dim response As HttpResponseMessage = Await HttpClient.
                GetAsync(BaseAddress &
                         "customeraccounts/" & "CustomerAccountBalance" &
                         "?" & urlParams)
            ' A non-2xx status throws here and lands in the Catch, so an HTTP error also yields 0.
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using json As New JsonTextReader(reader)
                        ' The body must be a bare JSON number, such as 12.5; the nested Using
                        ' blocks still dispose the reader chain when Return leaves them.
                        Return serializer.Deserialize(Of Double)(json)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CustomerAccountBalance")
            ' A caller cannot tell this failure value from a genuine zero balance.
            Return 0
        End Try
    End Function

End Class
