' Wraps the server's "settle" endpoints for foreign currencies and transactions as async calls,
' and is compiled only when NETSTANDARD is defined. Each method builds a URL from BaseAddress,
' sends a GET with a query string or a POST with a JSON body, and deserializes the JSON reply with
' the class's shared serializer. Any exception is logged under the method's name and turned into a
' default result, so no method throws to its caller. A failure is therefore visible only as an
' empty list, False or 0.
#If NETSTANDARD Then

Imports System.IO
Imports System.Text
Imports System.Threading.Tasks
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json

Partial Public Class Repository

    ''' <summary>
    ''' The Task is never faulted. A network error, a non-success status or a bad payload all
    ''' produce an empty list, so callers can enumerate the result without a null check.
    ''' </summary>
    Public Async Function [ForeignCurrencyList](isBackOffice As Boolean) As Task(Of IEnumerable(Of ForeignCurrency))
        Try
            ' VB formats the Boolean as its name, so True gives the URL
            ' "settle/foreigncurrencylist?isBackOffice=True".
            Dim query = $"isBackOffice={isBackOffice}"
            Dim response = Await HttpClient.GetAsync(BaseAddress & "settle/foreigncurrencylist?" & query).ConfigureAwait(False)
            ' Throws on any non-2xx status, which sends control to the Catch block and its default
            ' return.
            response.EnsureSuccessStatusCode()
            ' Reads the body as a stream straight into the JSON reader rather than as a whole
            ' string. The Using block disposes the reader chain and the stream once
            ' deserialization returns.
            Using stream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False),
                    sr As StreamReader = New StreamReader(stream),
                    jsonTextReader = New JsonTextReader(sr)

                Return serializer.Deserialize(Of IEnumerable(Of ForeignCurrency))(jsonTextReader)

            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "ForeignCurrencyList")
            Return New List(Of ForeignCurrency)
        End Try
    End Function

    Public Async Function [UpdateForeignCurrency](foreignCurrency As ForeignCurrency) As Task(Of Boolean)
        Try
            Dim json = JsonConvert.SerializeObject(foreignCurrency)
            Dim content As StringContent = New StringContent(json, Encoding.UTF8, "application/json")
            ' The route segment after "settle/" comes from GetAsyncMethodName(), unlike
            ' VoidTransaction, which uses a literal route.
            Dim response = Await HttpClient.PostAsync(BaseAddress & "settle/" & GetAsyncMethodName(), content).ConfigureAwait(False)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False),
                sr As StreamReader = New StreamReader(stream),
                jsonTextReader = New JsonTextReader(sr)

                Return serializer.Deserialize(Of Boolean)(jsonTextReader)

            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "UpdateForeignCurrency")
            Return False
        End Try
    End Function

    Public Async Function [InsertForeignCurrencyAndReturnID](foreignCurrency As ForeignCurrency) As Task(Of Integer)
        Try
            Dim json = JsonConvert.SerializeObject(foreignCurrency)
            Dim content As StringContent = New StringContent(json, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "settle/" & GetAsyncMethodName(), content).ConfigureAwait(False)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False),
                sr As StreamReader = New StreamReader(stream),
                jsonTextReader = New JsonTextReader(sr)

                Return serializer.Deserialize(Of Integer)(jsonTextReader)

            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "InsertForeignCurrencyAndReturnID")
            ' A result of 0 is the only failure signal, so callers must treat an ID of 0 as "not
            ' inserted".
            Return 0
        End Try
    End Function

    Public Async Function [VoidTransaction](transaction As Transaction, userId As Integer) As Task(Of Boolean)
        Try
            ' Sets the property on the caller's own object before serializing, so the change stays
            ' even when the request later fails.
            transaction.VoidUserId = userId
            Dim json = JsonConvert.SerializeObject(transaction)
            Dim content As StringContent = New StringContent(json, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "settle/" & "VoidTransaction", content).ConfigureAwait(False)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False),
                sr As StreamReader = New StreamReader(stream),
                jsonTextReader = New JsonTextReader(sr)

                Return serializer.Deserialize(Of Boolean)(jsonTextReader)

            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "VoidTransaction")
            Return False
        End Try
    End Function
    Public Async Function [TransactionSaveExtAuthCode](authCode As Integer, transactionId As Integer) As Task(Of Boolean)
        Try
            ' Both parameters are integers and need no URL escaping; authCode 5 with transactionId
            ' 12 gives "authCode=5&transactionId=12".
            Dim query = $"authCode={authCode}"
            query &= $"&transactionId={transactionId}"
            Dim response = Await HttpClient.GetAsync(BaseAddress & "settle/TransactionSaveExtAuthCode?" & query).ConfigureAwait(False)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False),
                    sr As StreamReader = New StreamReader(stream),
                    jsonTextReader = New JsonTextReader(sr)

                Return serializer.Deserialize(Of Boolean)(jsonTextReader)

            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "TransactionSaveExtAuthCode")
            ' False covers both a server reply of false and any failure, so the caller cannot tell
            ' them apart.
            Return False
        End Try
    End Function

End Class
#End If
