' Wraps inventory and delivery-fulfilment endpoints of the web service as async calls that share
' the class's HttpClient, BaseAddress and serializer. Each method builds a URL from BaseAddress
' plus a route, sends a GET or POST, and turns a non-success status into an exception. It then
' deserializes the JSON body straight from the response stream. Any exception is written to the
' error log and replaced by a fallback value, so callers never see an exception.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Serialization
Imports PosExtensions
Imports SettingsHelpers.ErrorLog

Partial Public Class Repository

    Async Function GetInventoryQuantityOnHandList() As Task(Of IEnumerable(Of InventoryQuantityOnHand))
        Try
            ' Whatever goes wrong here or while reading, the caller gets an empty list rather than
            ' an exception, so the result can always be enumerated.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/GetInventoryQuantityOnHandList")
            ' Throws for any non-2xx status, so the fallback in the Catch block is returned
            ' instead of parsing an error body.
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As New StreamReader(stream)
                    Using JsonReader As New JsonTextReader(reader)
                        ' Reading from the stream avoids buffering the whole body into a string
                        ' first. The nested Using blocks dispose the readers and the stream even
                        ' when Return leaves early.
                        Return (serializer.Deserialize(Of IEnumerable(Of InventoryQuantityOnHand))(JsonReader))
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return New List(Of InventoryQuantityOnHand)
        End Try
    End Function


    Async Function UpdateInventoryReceived() As Task(Of Boolean)
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/UpdateInventoryReceived")
            ' A failed call gives False, which callers cannot tell apart from the server itself
            ' answering false.
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As New StreamReader(stream)
                    Using JsonReader As New JsonTextReader(reader)
                        Return (serializer.Deserialize(Of Boolean)(JsonReader))
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Async Function ResolveFulfillmentIssues(request As UberEatsFulfillmentIssuesRequest.Rootobject) As Task(Of String)
        Try
            ' The request is serialized with JsonConvert's default settings, not with the shared
            ' serializer used to read replies.
            Dim json As String = JsonConvert.SerializeObject(request)
            Dim stringContent = New StringContent(json, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "ubereats/" & GetAsyncMethodName("ResolveFulfillmentIssues"), stringContent)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As New StreamReader(stream)
                    Using JsonReader As New JsonTextReader(reader)
                        Return (serializer.Deserialize(Of String)(JsonReader))
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' The literal "error" is returned on failure, so callers must compare against it
            ' rather than catch an exception.
            Return "error"
        End Try
    End Function

    Async Function ReturnToInventory(orderId As Integer) As Task(Of Boolean)
        Try
            Dim parameters As String = ""
            ' The integer is appended with no escaping, which needs none because it holds only
            ' digits and an optional minus sign.
            parameters += "orderId=" & orderId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/ReturnToInventory?" & parameters)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As New StreamReader(stream)
                    Using JsonReader As New JsonTextReader(reader)
                        Return (serializer.Deserialize(Of Boolean)(JsonReader))
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' Nothing converts to False for a Boolean, so failure reads the same as a false reply.
            Return Nothing
        End Try
    End Function
    Async Function InventoryCountReport(queryDate As Date, businessDayStartTime As Date) As Task(Of String)
        Try
            Dim parameters As String = ""
            ' The "s" format with the invariant culture always gives yyyy-MM-ddTHH:mm:ss whatever
            ' the machine locale. The colons are escaped, so a time of 09:30:00 is sent as
            ' 09%3A30%3A00.
            parameters += "queryDate=" & Uri.EscapeDataString(queryDate.ToString("s", System.Globalization.CultureInfo.InvariantCulture))
            parameters += "&businessDayStartTime=" & Uri.EscapeDataString(businessDayStartTime.ToString("s", System.Globalization.CultureInfo.InvariantCulture))
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/InventoryCountReport?" & parameters)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As New StreamReader(stream)
                    Using JsonReader As New JsonTextReader(reader)
                        Return (serializer.Deserialize(Of String)(JsonReader))
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' As in ResolveFulfillmentIssues, "error" marks failure and must be checked before the
            ' result is used as a report.
            Return "error"
        End Try
    End Function
End Class
