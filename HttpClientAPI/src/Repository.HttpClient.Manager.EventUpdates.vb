' Sends manager updates to a web service and turns each JSON reply into a Boolean or an Integer.
' Every method follows the same path: it serializes its argument (or builds a query string), calls
' an endpoint under BaseAddress & "manager/", rejects non-success status codes, then reads the
' body through the shared serializer. The methods share the class's HttpClient, BaseAddress and
' serializer, and none of them needs another to be called first. Any exception is logged and
' turned into False or 0, whether it comes from the network, a bad status or an unreadable body.
Imports LormeTia
Imports System.Net.Http
Imports SettingsHelpers
Imports System.Text
Imports System.IO
Imports Newtonsoft.Json

Partial Public Class Repository


    ''' <summary>
    ''' Uses a GET request, so the order id travels in the query string rather than in a body.
    ''' </summary>
    Public Async Function EndShiftUpdateDeliveries(orderId As Integer) As Task(Of Boolean)

        Try

            ' An Integer needs no URL escaping: orderId 42 gives "orderId=42", and -7 gives
            ' "orderId=-7".
            Dim queryString = "orderId=" & orderId
            ' The URL is built by plain string concatenation, so it is only well formed if
            ' BaseAddress ends with a slash.
            Dim response = Await HttpClient.GetAsync(BaseAddress & "manager/EndShiftUpdateDeliveries?" & queryString)
            ' Throws for any non-2xx status, which the Catch below turns into False.
            response.EnsureSuccessStatusCode()

            ' The nested Using blocks dispose the JSON reader, the stream reader and the stream
            ' even though Return leaves from inside them.
            Using responseStream = Await response.Content.ReadAsStreamAsync()
                Using responseStreamReader As New StreamReader(responseStream)
                    Using responseJsonReader As New JsonTextReader(responseStreamReader)
                        ' A body that is not a JSON Boolean makes Deserialize throw, which also
                        ' ends in the Catch.
                        Return serializer.Deserialize(Of Boolean)(responseJsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' Logging and then returning False means a transport error, a bad status and a server
            ' answer of false all look alike to the caller.
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Async Function UpdateEndOfDaySpecialEvent(endOfDay As EndOfDayInfo) As Task(Of Boolean)

        Try
            Dim obj = JsonConvert.SerializeObject(endOfDay)
            ' The body is sent as UTF-8 with a JSON media type so the server can read it as JSON.
            Dim content As New StringContent(obj, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "manager/UpdateEndOfDaySpecialEvent", content)
            response.EnsureSuccessStatusCode()

            Using responseStream = Await response.Content.ReadAsStreamAsync()
                Using responseStreamReader As New StreamReader(responseStream)
                    Using responseJsonReader As New JsonTextReader(responseStreamReader)
                        Return serializer.Deserialize(Of Boolean)(responseJsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Async Function UpdateSpecialEvent(specialEvent As SpecialEvent) As Task(Of Boolean)

        Try
            Dim obj = JsonConvert.SerializeObject(specialEvent)
            Dim content As New StringContent(obj, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "manager/UpdateSpecialEvent", content)
            response.EnsureSuccessStatusCode()

            Using responseStream = Await response.Content.ReadAsStreamAsync()
                Using responseStreamReader As New StreamReader(responseStream)
                    Using responseJsonReader As New JsonTextReader(responseStreamReader)
                        Return serializer.Deserialize(Of Boolean)(responseJsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Posts the same EndOfDayInfo type as UpdateEndOfDaySpecialEvent, and only the endpoint
    ''' differs, so the server decides which fields it reads.
    ''' </summary>
    Public Async Function UpdateTemperature(endOfDay As EndOfDayInfo) As Task(Of Boolean)

        Try
            Dim obj = JsonConvert.SerializeObject(endOfDay)
            Dim content As New StringContent(obj, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "manager/UpdateTemperature", content)
            response.EnsureSuccessStatusCode()

            Using responseStream = Await response.Content.ReadAsStreamAsync()
                Using responseStreamReader As New StreamReader(responseStream)
                    Using responseJsonReader As New JsonTextReader(responseStreamReader)
                        Return serializer.Deserialize(Of Boolean)(responseJsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Async Function UpdateMenuItemCounter(menuItemCounter As MenuItemCounter) As Task(Of Integer)

        Try
            Dim obj = JsonConvert.SerializeObject(menuItemCounter)
            Dim content As New StringContent(obj, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "manager/UpdateMenuItemCounter", content)
            response.EnsureSuccessStatusCode()

            Using responseStream = Await response.Content.ReadAsStreamAsync()
                Using responseStreamReader As New StreamReader(responseStream)
                    Using responseJsonReader As New JsonTextReader(responseStreamReader)
                        ' The reply is read as an Integer count instead of a success flag.
                        Return serializer.Deserialize(Of Integer)(responseJsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Returning 0 on failure means a server reply of 0 cannot be told apart from an error.
            Return 0
        End Try

    End Function


End Class
