' Each method asks the remote orders service for one value about seating or an order. It builds a
' query string, sends a GET to BaseAddress plus an "orders/" route, and checks the status. It then
' streams the JSON body through the shared serializer. All the methods share the class's
' HttpClient, BaseAddress, serializer and ErrorLog, and need no call order among them.
' GetTableInUseOrders swallows failures, while every other method logs and rethrows them.
Imports LormeTia
Imports SettingsHelpers
Imports System.Net.Http
Imports System.Net.Http.Headers

Partial Public Class Repository
    ''' <summary>
    ''' On any failure this returns an empty list rather than throwing, so callers cannot tell a
    ''' failed request from a chart with no in-use orders.
    ''' </summary>
    Public Async Function GetTableInUseOrders(seatingChartId As Integer, itemNameLength As Integer, userId As Integer, allowCrossEdit As Boolean) As Task(Of IEnumerable(Of OrderWithDetails))
        Try
            Dim httpParams = "seatingChartId=" & seatingChartId
            httpParams &= "&itemNameLength=" & itemNameLength
            httpParams &= "&userId=" & userId
            ' Concatenating a Boolean yields "True" or "False" in the query string.
            httpParams &= "&allowCrossEdit=" & allowCrossEdit

            Dim response = Await HttpClient.GetAsync(BaseAddress & "orders/GetTableInUseOrders?" & httpParams)
            ' A non-success status throws here, which sends it to the Catch block, so only
            ' successful bodies reach the deserializer.
            response.EnsureSuccessStatusCode()

            ' The nested Using blocks dispose the JSON reader, StreamReader and stream in reverse
            ' order, even when Return leaves from the innermost block.
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using jsonTextReader As New Newtonsoft.Json.JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of OrderWithDetails))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' This is the fallback after logging: a fresh empty list, never Nothing.
            Return New List(Of OrderWithDetails)
        End Try
    End Function

    Public Async Function MaximumGuestIDFromOrderId(orderId As Integer) As Task(Of Integer)
        Try
            Dim httpParams = "orderId=" & orderId

            Dim response = Await HttpClient.GetAsync(BaseAddress & "orders/MaximumGuestIDFromOrderId?" & httpParams)
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using jsonTextReader As New Newtonsoft.Json.JsonTextReader(sr)
                        ' The body must be a bare JSON number; anything else makes Deserialize
                        ' throw, and that error is logged and rethrown like an HTTP failure.
                        Return serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failed call is logged and passed on to the caller.
            Throw
        End Try
    End Function

    Public Async Function RoundOrderTotal(orderId As Integer, roundFactor As Double) As Task(Of Double)
        Try
            Dim httpParams = "orderId=" & orderId
            ' InvariantCulture fixes the decimal separator, so a factor of 0.05 is sent as "0.05"
            ' even where the local culture would write "0,05".
            httpParams &= "&roundFactor=" & roundFactor.ToString(System.Globalization.CultureInfo.InvariantCulture)

            Dim response = Await HttpClient.GetAsync(BaseAddress & "orders/RoundOrderTotal?" & httpParams)
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using jsonTextReader As New Newtonsoft.Json.JsonTextReader(sr)
                        Return serializer.Deserialize(Of Double)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failed call is logged and passed on to the caller.
            Throw
        End Try
    End Function

    Public Async Function GetTicketBalance(orderId As Integer, vatTax As Boolean) As Task(Of Double)
        Try
            Dim httpParams = "orderId=" & orderId
            ' As in GetTableInUseOrders, the flag goes over the wire as "True" or "False".
            httpParams &= "&vatTax=" & vatTax

            Dim response = Await HttpClient.GetAsync(BaseAddress & "orders/GetTicketBalance?" & httpParams)
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using jsonTextReader As New Newtonsoft.Json.JsonTextReader(sr)
                        Return serializer.Deserialize(Of Double)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failed call is logged and passed on to the caller.
            Throw
        End Try
    End Function

    Public Async Function IsDrawerResetOrArchived(orderId As Integer) As Task(Of Boolean)
        Try
            Dim httpParams = "orderId=" & orderId

            Dim response = Await HttpClient.GetAsync(BaseAddress & "orders/IsDrawerResetOrArchived?" & httpParams)
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using jsonTextReader As New Newtonsoft.Json.JsonTextReader(sr)
                        ' A JSON true or false in the body maps straight to the returned Boolean.
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failed call is logged and passed on to the caller.
            Throw
        End Try
    End Function
End Class
