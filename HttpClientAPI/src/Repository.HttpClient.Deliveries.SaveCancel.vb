' Wraps the remote deliveries endpoints for the shared Repository. Each method builds a URL from
' BaseAddress, sends the request through the shared HttpClient and streams the JSON reply through
' the shared serializer into a typed result. Only zone insertion posts a body, and the rest pass
' their arguments in the query string. Any failure, including a non-success status, is written to
' the error log and turned into a default value instead of being rethrown, so callers get 0, False
' or an empty list.
Imports LormeTia
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Threading.Tasks

Partial Public Class Repository

    ''' <summary>
    ''' Posts the zone as a UTF-8 JSON body and reads back the integer the server returns. On
    ''' failure, Return Nothing in an Integer function yields 0.
    ''' </summary>
    Public Async Function InsertDeliveryZoneAndReturnID(deliveryZone As DeliveryZone) As Task(Of Integer)
        Try
            Dim json = JsonConvert.SerializeObject(deliveryZone)

            Dim content = New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            ' BaseAddress is joined by plain concatenation, so it must end with a slash for the
            ' path to form correctly.
            Dim message = Await HttpClient.PostAsync(BaseAddress & "deliveries/InsertDeliveryZoneAndReturnID", content)
            ' Turns a non-2xx status into an exception that the Catch below logs, so an error
            ' response body never reaches the JSON reader.
            message.EnsureSuccessStatusCode()

            ' The nested Using blocks dispose the JSON reader, the text reader and the stream even
            ' when Return leaves from inside them.
            Using stream = Await message.Content.ReadAsStreamAsync()
                Using reader = New IO.StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Async Function DeliveryZonesList(isBackOffice As Boolean) As Task(Of IEnumerable(Of DeliveryZone))
        Try
            Dim params As String
            ' Concatenating a Boolean yields its text form, for example "isBackOffice=True".
            params = "isBackOffice=" & isBackOffice

            Dim message = Await HttpClient.GetAsync(BaseAddress & "deliveries/DeliveryZonesList?" & params)
            message.EnsureSuccessStatusCode()

            Using stream = Await message.Content.ReadAsStreamAsync()
                Using reader = New IO.StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of DeliveryZone))(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' A new empty list on failure lets callers enumerate the result without a null check.
            Return New List(Of DeliveryZone)
        End Try
    End Function

    Public Async Function SaveNewDelivery(orderId As Integer, userId As Integer, deliveryTransferOrderToDriver As Boolean) As Task(Of Boolean)
        Try

            Dim params As String
            params = "orderId=" & orderId
            params &= "&userId=" & userId
            ' Integers and Booleans render without reserved characters, so no URL encoding is
            ' applied to the query.
            params &= "&deliveryTransferOrderToDriver=" & deliveryTransferOrderToDriver

            Dim message = Await HttpClient.GetAsync(BaseAddress & "deliveries/SaveNewDelivery?" & params)
            message.EnsureSuccessStatusCode()

            Using stream = Await message.Content.ReadAsStreamAsync()
                Using reader = New IO.StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Return Nothing in a Boolean function gives False, so a failed request reads the same
            ' as a server reply of False.
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Same GET-and-deserialize pattern as SaveNewDelivery, with only the order ID in the query
    ''' string.
    ''' </summary>
    Public Async Function CheckInDelivery(orderId As Integer) As Task(Of Boolean)
        Try

            Dim params As String
            params = "orderId=" & orderId

            Dim message = Await HttpClient.GetAsync(BaseAddress & "deliveries/CheckInDelivery?" & params)
            message.EnsureSuccessStatusCode()

            Using stream = Await message.Content.ReadAsStreamAsync()
                Using reader = New IO.StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Differs from CheckInDelivery only in the endpoint it calls, and it falls back to False in
    ''' the same way.
    ''' </summary>
    Public Async Function CancelDelivery(orderId As Integer) As Task(Of Boolean)
        Try

            Dim params As String
            params = "orderId=" & orderId

            Dim message = Await HttpClient.GetAsync(BaseAddress & "deliveries/CancelDelivery?" & params)
            message.EnsureSuccessStatusCode()

            Using stream = Await message.Content.ReadAsStreamAsync()
                Using reader = New IO.StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
