' Wraps five server calls for the Repository partial class. Each one builds a URL from
' BaseAddress, sends a GET or a JSON POST through the shared HttpClient, and turns a non-success
' status into an exception. It then reads the JSON reply with the shared serializer. Every
' exception is logged with the method's name and replaced by a default value (False, 0 or the
' local time), so callers cannot tell a real answer from a failure.
Imports System.Net.Http
Imports PosExtensions.Utilities.MiscUtilities
Imports Newtonsoft.Json

Partial Public Class Repository

    ''' <summary>
    ''' Returns the server's boolean reply for the order and printer pair, or False on any error.
    ''' </summary>
    Public Async Function ReprintPrepTickets(ByVal orderId As Integer, ByVal remotePrinterId As Integer) As Task(Of Boolean)
        Try
            ' The query string is concatenated without escaping, which works because both values
            ' are integers.
            Dim parameters As String = "orderId=" & orderId
            parameters &= "&remotePrinterId=" & remotePrinterId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/ReprintPrepTickets?" & parameters)
            ' EnsureSuccessStatusCode throws on a non-2xx status and sends control to Catch, so a
            ' 404 or 500 also yields False.
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()

                Using streamReader As New IO.StreamReader(stream)

                    ' The nested Using blocks dispose the JSON reader, the stream reader and the
                    ' stream in turn when Return leaves them.
                    Using reader As JsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using

                End Using

            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "ReprintPrepTickets")
            Return False
        End Try


    End Function

    Public Async Function GetBusinessDayStartTime() As Task(Of Date)
        Try

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/GetBusinessDayStartTime")
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()

                Using streamReader As New IO.StreamReader(stream)

                    Using reader As JsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Date)(reader)
                    End Using

                End Using

            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetBusinessDayStartTime")
            ' On failure the fallback is the local clock's current time, not a business-day start,
            ' so callers get a plausible but possibly wrong date.
            Return Now
        End Try


    End Function

    Public Async Function SetOrderStatus(order As LormeTia.Ticket) As Task(Of Boolean)

        Try
            ' The ticket is serialized with JsonConvert's default settings, not with the
            ' serializer instance used to read the reply.
            Dim json As String = JsonConvert.SerializeObject(order)
            Dim StringContent = New StringContent(json, Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "utilities/setorderstatus", StringContent)
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()

                Using streamReader As New IO.StreamReader(stream)

                    Using reader As JsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using

                End Using

            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "SetOrderStatus")
            Return False
        End Try


    End Function

    Public Async Function GetOrderTransactionsTotal(orderId As Integer) As Task(Of Double)
        Try
            Dim parameters As String = "orderId=" & orderId
            ' The action segment comes from GetAsyncMethodName instead of a literal path, unlike
            ' the other calls here.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/" & GetAsyncMethodName("GetOrderTransactionsTotal") & "?" & parameters)
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()

                Using streamReader As New IO.StreamReader(stream)

                    Using reader As JsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Double)(reader)
                    End Using

                End Using

            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetOrderTransactionsTotal")
            ' Zero on error looks the same as an order whose transactions total zero.
            Return 0
        End Try
    End Function

    Public Async Function SaveCustomerAccountTransaction(transaction As LormeTia.CustomerAccountTransaction) As Task(Of Boolean)
        Try
            ' The station id is written onto the caller's object before serializing, so that
            ' object stays changed even if the post fails.
            transaction.PosStationId = GetPosStationId()
            Dim json As String = JsonConvert.SerializeObject(transaction)
            Dim stringContent = New StringContent(json, Text.Encoding.UTF8, "application/json")
            ' This call goes to the customeraccounts route rather than utilities, but it reads the
            ' reply and handles errors in the same way.
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "customeraccounts/SaveCustomerAccountTransaction", stringContent)
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()

                Using streamReader As New IO.StreamReader(stream)

                    Using reader As JsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using

                End Using

            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "SaveCustomerAccountTransaction")
            Return False
        End Try
    End Function

End Class
