' Calls the orders endpoints of a web API with HTTP GET and turns each JSON reply into a Boolean,
' an Integer or a sequence of Transaction or Ticket objects. Each method builds a query string
' from its arguments and appends it to BaseAddress, then calls EnsureSuccessStatusCode so that any
' non-success status becomes an exception. The body is read through the shared serializer. Any
' exception is logged through ErrorLog and replaced by a fallback value, so callers never see a
' throw.
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function TicketHasTransactions(ticketId As Integer) As System.Threading.Tasks.Task(Of Boolean)
        Try
            Dim parameters As String = "ticketId=" & ticketId
            ' The route is joined to BaseAddress with no separator, so BaseAddress must end with a
            ' slash. For example, ticketId 42 requests "orders/TicketHasTransactions?ticketId=42".
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orders/TicketHasTransactions?" & parameters)
                response.EnsureSuccessStatusCode()
                ' The body is deserialized straight from the stream rather than read into a string
                ' first, and the combined Using disposes the reader, the StreamReader and the
                ' stream.
                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync(),
                sr As New IO.StreamReader(stream),
                jsonTextReader As New JsonTextReader(sr)

                    Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failed request and a ticket without transactions both give False.
            Return False
        End Try
    End Function

    Public Async Function OrderTransactions(orderId As Integer, posStationId As Integer) As System.Threading.Tasks.Task(Of IEnumerable(Of Transaction))
        Try
            Dim parameters As String = "orderId=" & orderId
            ' With orderId 7 and posStationId 3, the query becomes "orderId=7&posStationId=3".
            parameters &= "&posStationId=" & posStationId
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orders/OrderTransactions?" & parameters)
                response.EnsureSuccessStatusCode()
                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync(),
                sr As New IO.StreamReader(stream),
                jsonTextReader As New JsonTextReader(sr)

                    Return serializer.Deserialize(Of IEnumerable(Of Transaction))(jsonTextReader)
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure this returns an empty list rather than Nothing, so callers can enumerate
            ' the result directly.
            Return New List(Of Transaction)
        End Try
    End Function

    Public Async Function UserIdFromOrderId(orderId As Integer) As Threading.Tasks.Task(Of Integer)
        Try
            Dim parameters As String = "orderId=" & orderId
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orders/UserIdFromOrderId?" & parameters)
                response.EnsureSuccessStatusCode()
                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync(),
                sr As New IO.StreamReader(stream),
                jsonTextReader As New JsonTextReader(sr)

                    Return serializer.Deserialize(Of Integer)(jsonTextReader)
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing converts to 0 in an Integer function, so 0 means failure here and cannot be
            ' told apart from a returned id of 0.
            Return Nothing
        End Try
    End Function

    Public Async Function OrderTypeIdFromOrderId(orderId As Integer) As Threading.Tasks.Task(Of Integer)
        Try
            Dim parameters As String = "orderId=" & orderId
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orders/OrderTypeIdFromOrderId?" & parameters)
                response.EnsureSuccessStatusCode()
                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync(),
                sr As New IO.StreamReader(stream),
                jsonTextReader As New JsonTextReader(sr)

                    Return serializer.Deserialize(Of Integer)(jsonTextReader)
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' As in UserIdFromOrderId, a failure comes back as 0.
            Return Nothing
        End Try
    End Function

    Public Async Function CombineOrdersList(excludeorderId As Integer, userCrossEditPermission As Boolean, userId As Integer) As Threading.Tasks.Task(Of IEnumerable(Of Ticket))
        Try
            Dim parameters As String = "excludeorderId=" & excludeorderId
            ' VB writes the Boolean as "True" or "False". With 5, True and 2, the query is
            ' "excludeorderId=5&userCrossEditPermission=True&userId=2".
            parameters &= "&userCrossEditPermission=" & userCrossEditPermission
            parameters &= "&userId=" & userId
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orders/CombineOrdersList?" & parameters)
                response.EnsureSuccessStatusCode()
                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync(),
                sr As New IO.StreamReader(stream),
                jsonTextReader As New JsonTextReader(sr)

                    Return serializer.Deserialize(Of IEnumerable(Of Ticket))(jsonTextReader)
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Any failure gives an empty ticket list, so an error looks like having no orders to
            ' combine.
            Return New List(Of Ticket)
        End Try

    End Function


End Class
