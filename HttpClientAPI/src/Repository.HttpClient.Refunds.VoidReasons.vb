' Calls a remote refunds web API through the class's shared HttpClient and BaseAddress to read and
' save refund reasons and to void orders, turning each JSON reply into an Integer or Boolean. Each
' method builds its request from a query string or a JSON body, rejects non-success status codes,
' then reads the reply stream through the shared serializer. Every exception is logged and
' swallowed, so callers get 0 or False instead of an exception.
Imports System.Text
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.IO
Imports Newtonsoft.Json

Imports LormeTia
Partial Public Class Repository

    Public Async Function RefundVoidReasonId() As Task(Of Integer)
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "refunds/RefundVoidReasonId")
            ' EnsureSuccessStatusCode throws on any non-2xx status, which lands in the Catch
            ' below, so an HTTP error reaches the caller the same way as a network or parse
            ' failure.
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Nothing converts to 0 for an Integer, so a failed call returns 0, which looks the
            ' same as a real id of 0.
            Return Nothing
        End Try
    End Function

    Public Async Function InsertRefundReasonAndReturnId(refundReason As RefundReason) As Task(Of Integer)
        Try
            ' The body is written with JsonConvert's default settings, not with the serializer
            ' field used to read the reply, so settings on that field do not shape the request.
            Dim json = JsonConvert.SerializeObject(refundReason)
            Dim content = New StringContent(json, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "refunds/InsertRefundReasonAndReturnId", content)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Async Function UpdateRefundOrderId(refundId As Integer, orderId As Integer) As Task(Of Boolean)
        Try
            ' Integers render as plain digits, so the query needs no URL escaping; refundId 12 and
            ' orderId 7 give "refundId=12&orderId=7".
            Dim query As String = "refundId=" & refundId
            query &= "&orderId=" & orderId
            ' This update is sent as a GET, and the server's JSON reply is read as the Boolean
            ' result.
            Dim response = Await HttpClient.GetAsync(BaseAddress & "refunds/UpdateRefundOrderId?" & query)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Nothing converts to False for a Boolean, so an exception reads the same as the
            ' server answering false.
            Return Nothing
        End Try
    End Function

    Public Async Function RefundVoidOrder(orderId As Integer, refundId As Integer, voidUserId As Integer) As Task(Of Boolean)
        Try
            Dim query As String = "orderId=" & orderId
            query &= "&refundId=" & refundId
            ' For orderId 5, refundId 9 and voidUserId 3, the request ends
            ' "RefundVoidOrder?orderId=5&refundId=9&voidUserId=3".
            query &= "&voidUserId=" & voidUserId

            Dim response = Await HttpClient.GetAsync(BaseAddress & "refunds/RefundVoidOrder?" & query)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Async Function UpdateRefundReason(refundReason As RefundReason) As Task(Of Boolean)
        Try
            Dim json = JsonConvert.SerializeObject(refundReason)
            Dim content = New StringContent(json, Encoding.UTF8, "application/json")
            ' Follows the same POST path as InsertRefundReasonAndReturnId, but the reply is parsed
            ' as a Boolean instead of a new id.
            Dim response = Await HttpClient.PostAsync(BaseAddress & "refunds/UpdateRefundReason", content)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' As in the other methods, a logged failure returns False.
            Return Nothing
        End Try
    End Function

End Class
