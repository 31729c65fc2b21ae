' Five async wrappers call "customers/..." GET endpoints under BaseAddress and share the
' class-wide HttpClient and serializer; no call depends on another running first. Each one builds
' a query string, requires a success status, and streams the JSON body through a StreamReader and
' JsonTextReader into the expected type. Any exception, including a non-success status, is logged
' through ErrorLog.WriteErrorLog and replaced by a fallback value, so callers never see the
' exception.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.Net.Http
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class Repository

#Region "CustomerController"
    Public Async Function GetNewOrderIdByUser(userId As Integer, posStationId As Integer) As Task(Of Integer)
        Try
            ' For example, userId 5 and posStationId 2 give the request path
            ' "customers/GetNewOrderIdByUser?userId=5&posStationId=2".
            Dim paramString As String = $"userId={userId}"
            paramString &= $"&posStationId={posStationId}"

            Using response = Await HttpClient.GetAsync(BaseAddress & "customers/GetNewOrderIdByUser?" & paramString)

                ' A non-2xx status throws HttpRequestException here, so the body is never parsed
                ' and the catch supplies the fallback.
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New IO.StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            ' The JSON reader parses straight from the response stream, so the
                            ' body is never held as one whole string.
                            Return serializer.Deserialize(Of Integer)(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing for an Integer is 0, so a failed call reads as order id 0.
            Return Nothing

        End Try
    End Function


    Public Async Function PhoneNumberFromCustomerId(customerId As Integer) As Task(Of String)
        Try
            Dim paramString As String = $"customerId={customerId}"

            Dim response = Await HttpClient.GetAsync(BaseAddress & "customers/PhoneNumberFromCustomerId?" & paramString)

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of String)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return ""

        End Try
    End Function

    Public Async Function CustomerIdFromCustomerDetailsId(customerDetailsId As Integer) As Task(Of Integer)
        Try
            Dim paramString As String = $"customerDetailsId={customerDetailsId}"

            Dim response = Await HttpClient.GetAsync(BaseAddress & "customers/CustomerIdFromCustomerDetailsId?" & paramString)

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failure returns 0, so a caller cannot tell a failed lookup from a server result of
            ' 0.
            Return 0

        End Try
    End Function

    Public Async Function DeleteCustomer(customerId As Integer) As Task(Of Boolean)
        Try

            Dim paramString As String = $"customerId={customerId}"
            ' Deletion is requested with a GET, so the customer id travels in the query string.
            Dim response = Await HttpClient.GetAsync(BaseAddress & "customers/DeleteCustomer?" & paramString)

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        ' The server's JSON boolean is returned as is; a failed request also gives
                        ' False below.
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False

        End Try
    End Function

    Public Async Function DefaultCustomerDetail(customerId As Integer) As Task(Of CustomerDetail)
        Try

            Dim paramString As String = $"customerId={customerId}"
            Dim response = Await HttpClient.GetAsync(BaseAddress & "customers/DefaultCustomerDetail?" & paramString)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of CustomerDetail)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' CustomerDetail is a reference type, so on failure callers receive a null object and
            ' must check for it before use.
            Return Nothing

        End Try
    End Function

#End Region

End Class
