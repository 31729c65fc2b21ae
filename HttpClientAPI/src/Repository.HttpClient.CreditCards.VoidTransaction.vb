' Voids one credit card transaction with a GET request whose query carries the id and two
' auto-settle flags, and reads the JSON reply as a Boolean. Any failure, a non-success status
' included, is logged and returned as False.
Imports LormeTia
Imports Newtonsoft.Json
Imports HttpClientAPI.Classes.Services
Imports SettingsHelpers
Imports PosExtensions
Imports System
Imports System.Threading.Tasks
Imports System.Net.Cache
Imports System.Net.Http
Imports System.IO

Partial Public Class Repository

    Public Async Function VoidCreditCardTransaction(creditCardTransactionId As Integer, autoSettleFractionalBalance As Boolean, autoSettleOrdersWithNoTransactions As Boolean) As Task(Of Boolean)
        Try
            Dim parameters = "creditCardTransactionId=" & creditCardTransactionId
            ' VB's & turns a Boolean into "True" or "False", so the flags are sent as those words.
            parameters += "&autoSettleFractionalBalance=" & autoSettleFractionalBalance
            parameters += "&autoSettleOrdersWithNoTransactions=" & autoSettleOrdersWithNoTransactions
            Dim response = Await HttpClient.GetAsync(BaseAddress & "creditcards/VoidCreditCardTransaction?" & parameters)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync(),
                sr As New StreamReader(stream),
              jsonTextReader As New JsonTextReader(sr)
                Return serializer.Deserialize(Of Boolean)(jsonTextReader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failed call therefore looks the same as a void the server refused.
            Return False
        End Try
    End Function

End Class
