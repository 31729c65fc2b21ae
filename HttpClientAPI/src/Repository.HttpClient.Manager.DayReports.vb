' Calls the manager endpoints over HTTP for end-of-day work: it fetches the IDs of orders to void,
' lists end-of-day reports, inserts special events and revenue centers and returns their new IDs,
' and posts weather info. Each method joins BaseAddress with a manager route, sends a GET or a
' JSON POST through the shared httpClient, and requires a success status. It then deserializes the
' response body with the shared serializer. Any exception is logged through ErrorLog and replaced
' with a fallback value (an empty list, 0 or False) instead of being rethrown.
Imports System.Net.Http
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers
Imports System.Text
Imports System.IO

Partial Public Class Repository

    Public Async Function EndOfDayOrdersToVoid() As Task(Of IEnumerable(Of Integer))

        Dim result As IEnumerable(Of Integer)
        Try
            Dim response As HttpResponseMessage = Await httpClient.GetAsync(BaseAddress + "manager/EndOfDayOrdersToVoid")
            ' A non-2xx status throws here, which jumps to the Catch, so a server error returns an
            ' empty list rather than propagating.
            response.EnsureSuccessStatusCode()

            ' The body is deserialized straight from the response stream without first being
            ' buffered into a string. The nested Using blocks dispose the JSON reader, then the
            ' StreamReader, then the stream.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReading As New JsonTextReader(reader)
                        result = serializer.Deserialize(Of IEnumerable(Of Integer))(jsonReading)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers receive an empty list on failure, so a failed call looks the same as a day
            ' with no orders to void.
            result = New List(Of Integer)
        End Try
        Return result
    End Function

    Public Async Function GetEndOfDayReportsList(ByVal includeAll As Boolean) As Task(Of IEnumerable(Of EndOfDayReport))

        Dim result As IEnumerable(Of EndOfDayReport)
        Try
            ' Concatenating a Boolean with & gives its text form, so includeAll = True produces
            ' "includeAll=True".
            Dim query As String = "includeAll=" & includeAll

            Dim response As HttpResponseMessage = Await httpClient.GetAsync(BaseAddress + "manager/GetEndOfDayReportsList" & "?" & query)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReading As New JsonTextReader(reader)
                        result = serializer.Deserialize(Of IEnumerable(Of EndOfDayReport))(jsonReading)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' This is the same failure fallback as for the void list, so an empty report list can
            ' also mean the request failed.
            result = New List(Of EndOfDayReport)
        End Try
        Return result
    End Function

    Public Async Function InsertSpecialEventAndReturnID(ByVal specialEvent As SpecialEvent) As Task(Of Integer)

        Dim result As Integer

        Try
            ' The request body is built with JsonConvert's static serializer, not the shared
            ' serializer instance used below for reading the response.
            Dim dataString As String = JsonConvert.SerializeObject(specialEvent)
            Dim requestContent As New StringContent(dataString, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await httpClient.PostAsync(BaseAddress + "manager/InsertSpecialEventAndReturnID", requestContent)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReading As New JsonTextReader(reader)
                        ' The server must reply with a bare JSON number, such as 42, for this to
                        ' deserialize as the new ID.
                        result = serializer.Deserialize(Of Integer)(jsonReading)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Zero stands for failure here, so a server reply of 0 cannot be told apart from an
            ' error.
            result = 0
        End Try

        Return result
    End Function

    Public Async Function InsertRevenueCenterAndReturnID(ByVal revenueCenter As RevenueCenter) As Task(Of Integer)

        Dim result As Integer

        Try
            Dim dataString As String = JsonConvert.SerializeObject(revenueCenter)
            Dim requestContent As New StringContent(dataString, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await httpClient.PostAsync(BaseAddress + "manager/InsertRevenueCenterAndReturnID", requestContent)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReading As New JsonTextReader(reader)
                        result = serializer.Deserialize(Of Integer)(jsonReading)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The same zero-on-failure rule as for special events applies to revenue centers.
            result = 0
        End Try

        Return result
    End Function

    Public Async Function UpdateWeather(ByVal endOfDayInfo As EndOfDayInfo) As Task(Of Boolean)

        Dim result As Boolean

        Try
            Dim dataString As String = JsonConvert.SerializeObject(endOfDayInfo)
            Dim requestContent As New StringContent(dataString, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await httpClient.PostAsync(BaseAddress + "manager/updateweather", requestContent)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReading As New JsonTextReader(reader)
                        ' The server must reply with a bare JSON true or false. Any other body
                        ' throws and ends up as False.
                        result = serializer.Deserialize(Of Boolean)(jsonReading)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A False result covers both a server answer of false and any failed request.
            result = False
        End Try

        Return result
    End Function

End Class
