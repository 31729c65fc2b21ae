' Fetches order-recall data from a remote HTTP service. Each method appends an "orderrecall/"
' route and an optional query string to BaseAddress, awaits a GET on the shared HttpClient and
' requires a success status. It then streams the JSON body through the shared Serializer into the
' return type. Any exception is logged through ErrorLog and turned into an empty list or zero
' instead of being rethrown, so callers cannot tell a failed call from a genuinely empty or zero
' answer. The methods share only HttpClient, BaseAddress and Serializer and need no call order.
Imports LormeTia
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.IO
Imports SettingsHelpers
Imports PosExtensions

Partial Public Class Repository
    Public Async Function RecallList(orderId As Integer, ordersOpenAllCommandIndex As Integer, orderListDelayedCommandIndex As Integer, myOrdersCommandIndex As Integer, allowCrossEdit As Boolean, userId As Integer, orderTypesFilterCommandIndex As Integer, orderAscending As Boolean, displaySettledOrders As Boolean, displayArchivedOrders As Boolean, vatTax As Boolean, voidsOnly As Boolean, Optional isApp As Boolean = False, Optional IsUberEats As Boolean = False) As Task(Of IEnumerable(Of OrderRecallList))
        Try
            ' Values are concatenated with no URL encoding; Booleans render as "True" or "False",
            ' so orderId 5 and allowCrossEdit True give "orderId=5&...&allowCrossEdit=True".
            Dim querystring As String = "orderId=" & orderId
            querystring &= "&ordersOpenAllCommandIndex=" & ordersOpenAllCommandIndex
            querystring &= "&orderListDelayedCommandIndex=" & orderListDelayedCommandIndex
            querystring &= "&myOrdersCommandIndex=" & myOrdersCommandIndex
            querystring &= "&allowCrossEdit=" & allowCrossEdit
            querystring &= "&userId=" & userId
            querystring &= "&orderTypesFilterCommandIndex=" & orderTypesFilterCommandIndex
            querystring &= "&orderAscending=" & orderAscending
            querystring &= "&displaySettledOrders=" & displaySettledOrders
            querystring &= "&displayArchivedOrders=" & displayArchivedOrders
            querystring &= "&vatTax=" & vatTax
            querystring &= "&voidsOnly=" & voidsOnly
            querystring &= "&isApp=" & isApp
            ' Both optional flags are always sent, so left at their defaults they appear as
            ' "&isApp=False&IsUberEats=False".
            querystring &= "&IsUberEats=" & IsUberEats
            Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(BaseAddress & "orderrecall/RecallList?" & querystring)
            ' A non-2xx status throws here and lands in the Catch, so a 404 or 500 yields an empty
            ' list just like a network error.
            response.EnsureSuccessStatusCode()
            ' Deserializing straight from the stream avoids building the whole body as a string;
            ' returning inside the nested Using blocks still disposes the JSON reader, the
            ' StreamReader and the stream.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonReader = New JsonTextReader(reader)
                        ' A body of JSON null deserializes to Nothing, so this path can hand back
                        ' Nothing rather than an empty list.
                        Dim result = Serializer.Deserialize(Of IEnumerable(Of OrderRecallList))(jsonReader)
                        Return result
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A fresh empty list lets callers enumerate the result without a null check after any
            ' failure.
            Return New List(Of OrderRecallList)
        End Try
    End Function

    Public Async Function VoidReasons() As Task(Of IEnumerable(Of VoidReason))
        Try
            Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(BaseAddress & "orderrecall/VoidReasons")
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonReader = New JsonTextReader(reader)
                        Dim result = Serializer.Deserialize(Of IEnumerable(Of VoidReason))(jsonReader)
                        Return result
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of VoidReason)
        End Try
    End Function

    ''' <summary>
    ''' Same request pattern as RecallList, with only orderId in the query string and a single
    ''' integer as the body.
    ''' </summary>
    Public Async Function PrepTicketCount(orderId As Integer) As Task(Of Integer)
        Try
            Dim querystring As String = "orderId=" & orderId
            Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(BaseAddress & "orderrecall/PrepTicketCount?" & querystring)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonReader = New JsonTextReader(reader)
                        Dim result = Serializer.Deserialize(Of Integer)(jsonReader)
                        Return result
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing converts to 0 for Integer, so a failed request returns 0, the same as a real
            ' count of zero.
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Mirrors PrepTicketCount against the DriverId route.
    ''' </summary>
    Public Async Function DriverId(orderId As Integer) As Task(Of Integer)
        Try
            Dim querystring As String = "orderId=" & orderId
            Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(BaseAddress & "orderrecall/DriverId?" & querystring)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonReader = New JsonTextReader(reader)
                        Dim result = Serializer.Deserialize(Of Integer)(jsonReader)
                        Return result
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' As above, failure returns 0, which callers cannot distinguish from a driver id of 0
            ' sent by the service.
            Return Nothing
        End Try
    End Function

End Class
