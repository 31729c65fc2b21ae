' Wraps calls to the customer-accounts endpoints of a web service at BaseAddress, using the
' class's shared HttpClient and JSON serializer. Each method builds a URL or JSON body, sends a
' GET or POST, and checks the status. It then streams the reply through a StreamReader and
' JsonTextReader into the serializer. Any exception, including a non-success status, is logged
' through ErrorLog and replaced by a fallback value, so none of these methods throws to its
' caller.
Imports System.Globalization
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers


Partial Public Class Repository

    ''' <summary>
    ''' Because a failed call also returns 0, a caller cannot tell an error from a real count of
    ''' zero.
    ''' </summary>
    Public Async Function CustomerAccountTransactionsCount(customerId As Integer) As Task(Of Integer)
        Try
            Dim queryString As String = "customerId=" & customerId

            Using response = Await HttpClient.GetAsync(BaseAddress & "customeraccounts/CustomerAccountTransactionsCount?" & queryString)
                ' Any non-2xx status throws HttpRequestException here, which the Catch turns into
                ' the fallback value.
                response.EnsureSuccessStatusCode()
                ' The body is read as a stream, not loaded as one string; the nested Using blocks
                ' dispose the reader chain and response after Return has deserialized.
                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using streamReader = New StreamReader(stream)
                        Using jsonReader = New JsonTextReader(streamReader)
                            Return serializer.Deserialize(Of Integer)(jsonReader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    Public Async Function CustomerAccount(customerAccountId As Integer) As Task(Of CustomerAccount)
        Try
            Dim queryString As String = "customerAccountId=" & customerAccountId

            Using response = Await HttpClient.GetAsync(BaseAddress & "customeraccounts/CustomerAccount?" & queryString)
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using streamReader = New StreamReader(stream)
                        Using jsonReader = New JsonTextReader(streamReader)
                            Return serializer.Deserialize(Of CustomerAccount)(jsonReader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing marks a failed call, and a JSON null body would also deserialize to Nothing,
            ' so callers must check for it before use.
            Return Nothing
        End Try

    End Function

    Public Async Function SaveCustomerAccount(customerAccount As CustomerAccount) As Task(Of Integer)
        Try

            ' The request is built with JsonConvert's default settings rather than the shared
            ' serializer that reads replies, so settings on that instance do not shape what is
            ' sent.
            Dim json As String = JsonConvert.SerializeObject(customerAccount)
            Dim content = New StringContent(json, Encoding.UTF8, "application/json")
            Using response = Await HttpClient.PostAsync(BaseAddress & "customeraccounts/SaveCustomerAccount", content)
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using streamReader = New StreamReader(stream)
                        Using jsonReader = New JsonTextReader(streamReader)
                            Return serializer.Deserialize(Of Integer)(jsonReader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    Public Async Function CustomerAccountTransactions(customerAccountId As Integer, transactionsStartDate As Date, transactionsEndDate As Date) As Task(Of IEnumerable(Of CustomerAccountTransaction))
        Try
            Dim queryString As String = "customerAccountId=" & customerAccountId
            ' Each date is appended as an escaped, culture-invariant ISO 8601 string, so the
            ' service must parse that format.
            queryString &= "&transactionsStartDate=" & Uri.EscapeDataString(transactionsStartDate.ToString("yyyy-MM-ddTHH:mm:ss.fffffff", CultureInfo.InvariantCulture))
            ' The format has no offset or Kind specifier, so Local and Utc dates both go out as
            ' bare wall-clock times; escaping turns each colon into %3A.
            queryString &= "&transactionsEndDate=" & Uri.EscapeDataString(transactionsEndDate.ToString("yyyy-MM-ddTHH:mm:ss.fffffff", CultureInfo.InvariantCulture))

            Using response = Await HttpClient.GetAsync(BaseAddress & "customeraccounts/CustomerAccountTransactions?" & queryString)
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using streamReader = New StreamReader(stream)
                        Using jsonReader = New JsonTextReader(streamReader)
                            Return serializer.Deserialize(Of IEnumerable(Of CustomerAccountTransaction))(jsonReader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list on failure lets callers loop without a null check, but it looks the
            ' same as an account with no transactions in the range.
            Return New List(Of CustomerAccountTransaction)
        End Try

    End Function

End Class
