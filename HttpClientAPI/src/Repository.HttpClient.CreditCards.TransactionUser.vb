' Asks the web API which credit-card user belongs to a transaction. It sends the transaction id
' and the cashier flag as a GET query string through the shared HttpClient and BaseAddress, and
' reads the JSON reply as an Integer with the shared serializer; any failure is logged and becomes
' 0.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.IO
Imports System.Net.Http

Partial Public Class Repository


    Public Async Function CcUserIdFromTransactionId(transactionId As Integer, isCashier As Boolean) As Task(Of Integer)
        Try
            ' For transactionId 42 and isCashier True the query is
            ' transactionId=42&isCashier=True, because & turns the Boolean into True or False.
            Dim qsStr = "transactionId=" & transactionId
            qsStr &= "&isCashier=" & isCashier
            Dim responseMessage As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}creditcards/CcUserIdFromTransactionId?{qsStr}")
            responseMessage.EnsureSuccessStatusCode
            Using responseStream As Stream = Await responseMessage.Content.ReadAsStreamAsync
                Using streamReader As StreamReader = New StreamReader(responseStream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
