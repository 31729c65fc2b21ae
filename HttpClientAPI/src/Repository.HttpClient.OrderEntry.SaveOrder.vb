' Wraps the server's order-entry endpoints: each method builds a URL by appending a path to
' BaseAddress, sends a GET or a JSON POST through the shared HttpClient, and reads the reply
' through the shared serializer. BaseAddress must end with a slash, because the path is appended
' directly with no separator. No method throws to its caller. Any failure is logged and replaced
' by a fixed fallback value, so callers must treat that value as the failure signal.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository
    ''' <summary>
    ''' Any failure returns the current local time, so the result is always a plausible date, even
    ''' when the server was never reached.
    ''' </summary>
    Public Async Function GetOrderTimeDateStamp(ByVal orderId As Integer) As Task(Of Date)
        Try
            ' Integers need no escaping, so plain concatenation is enough; for example, orderId 42
            ' gives "orderId=42".
            Dim url As String = "orderId=" & orderId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}orderentry/GetOrderTimeDateStamp?{url}")
            ' A non-2xx status throws here, which sends control to the Catch block and its
            ' fallback return.
            response.EnsureSuccessStatusCode()
            ' The stream, reader and JSON reader are disposed in reverse order even though Return
            ' runs inside them.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using json As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Date)(json)
                    End Using
                End Using
            End Using
        Catch e As Exception
            ErrorLog.WriteErrorLog(e)
            Return Now
        End Try
    End Function
    ''' <summary>
    ''' A failure returns False, which looks the same as the server itself answering false.
    ''' </summary>
    Public Async Function SaveDiscounts(ByVal discounts As SaveDiscountsDTO) As Task(Of Boolean)
        Try
            ' The request body uses JsonConvert's default settings, while the reply is read by the
            ' serializer field, so the two may not share settings.
            Dim stringContent As String = JsonConvert.SerializeObject(discounts)
            Dim webContent As StringContent = New StringContent(stringContent, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync($"{BaseAddress}orderentry/SaveDiscounts", webContent)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using json As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(json)
                    End Using
                End Using
            End Using
        Catch e As Exception
            ErrorLog.WriteErrorLog(e)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the integer the server replies with; a failure returns 0, so callers should treat 0
    ''' as "not saved".
    ''' </summary>
    Public Async Function SaveOrder(ByVal order As SubmitOrderDTO) As Task(Of Integer)
        Try
            Dim stringContent As String = JsonConvert.SerializeObject(order)
            Dim webContent As StringContent = New StringContent(stringContent, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync($"{BaseAddress}orderentry/SaveOrder", webContent)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using json As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(json)
                    End Using
                End Using
            End Using
        Catch e As Exception
            ErrorLog.WriteErrorLog(e)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' A failure yields an empty list rather than Nothing, so callers can enumerate the result
    ''' without a null check.
    ''' </summary>
    Public Async Function OrderTypes() As Task(Of IEnumerable(Of OrderType))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}orderentry/ordertypes")
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using json As JsonTextReader = New JsonTextReader(reader)
                        ' If the body is a JSON null, Deserialize returns Nothing here; the
                        ' empty-list fallback applies only to exceptions.
                        Return serializer.Deserialize(Of IEnumerable(Of OrderType))(json)
                    End Using
                End Using
            End Using
        Catch e As Exception
            ErrorLog.WriteErrorLog(e)
            Return New List(Of OrderType)
        End Try
    End Function
    Public Async Function ItemRecipe(ByVal itemId As Integer, itemTypeId As Integer) As Task(Of IEnumerable(Of InventoryItemAssignment))
        Try
            Dim url As String = "itemId=" & itemId
            ' Both ids are sent as query parameters; for example, itemId 5 and itemTypeId 2 give
            ' "itemId=5&itemTypeId=2".
            url &= "&itemTypeId=" & itemTypeId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}orderentry/ItemRecipe?{url}")
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using json As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of InventoryItemAssignment))(json)
                    End Using
                End Using
            End Using
        Catch e As Exception
            ErrorLog.WriteErrorLog(e)
            ' As in OrderTypes, a failure returns an empty list, so a failed call looks like an
            ' item with no recipe entries.
            Return New List(Of InventoryItemAssignment)
        End Try
    End Function

End Class
