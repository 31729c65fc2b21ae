' Calls order-entry HTTP endpoints with three GET reads (price-by-weight lists, the most recent
' order id, order event definitions) and one POST that saves an order event. Each method appends
' its path to BaseAddress, throws on a non-success status, and reads the JSON response through the
' shared serializer. An exception is logged under the method's name and replaced by an empty list
' or 0.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Net.Http
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository
    Public Async Function GetPriceByWeightList() As Task(Of IEnumerable(Of PriceByWeightList))
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress + "orderentry/GetPriceByWeightList")
            response.EnsureSuccessStatusCode()

            ' The body goes from the stream into JsonTextReader without first being read into a
            ' string, and the Using blocks dispose reader, stream reader and stream even when the
            ' method returns from inside them.
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using reader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of PriceByWeightList))(reader)
                    End Using
                End Using
            End Using
        Catch e As Exception
            ErrorLog.WriteErrorLog(e, "GetPriceByWeightList")
            Return New List(Of PriceByWeightList)
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 both on failure and when the server sends 0, so callers cannot tell an error from
    ''' a real zero id.
    ''' </summary>
    Public Async Function MostRecentOrderId() As Task(Of Integer)
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress + "orderentry/MostRecentOrderId")
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using reader = New JsonTextReader(streamReader)
                        ' The body must be a bare JSON number such as 42. Anything else throws and
                        ' ends in the catch, which returns 0.
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using
        Catch e As Exception
            ErrorLog.WriteErrorLog(e, "MostRecentOrderId")
            Return 0
        End Try
    End Function


    ' ORDER EVENTS
    Public Async Function GetOrderEventDefinitions() As Task(Of IEnumerable(Of OrderEventDefinition))
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress + "orderentry/getordereventdefinitions")
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using reader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of OrderEventDefinition))(reader)
                    End Using
                End Using
            End Using
        Catch e As Exception
            ErrorLog.WriteErrorLog(e, "GetOrderEventDefinitions")
            Return New List(Of OrderEventDefinition)
        End Try
    End Function

    Public Async Function SaveOrderEvent(orderEvent As OrderEvent) As Task(Of Integer)
        Try
            ' The event is serialized with JsonConvert's default settings, so settings configured
            ' on the shared serializer do not apply to the request body.
            Dim json = JsonConvert.SerializeObject(orderEvent)
            Dim content As New StringContent(json, Text.Encoding.UTF8, "application/json")

            Dim response = Await HttpClient.PostAsync(BaseAddress + "orderentry/SaveOrderEvent", content)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using reader = New JsonTextReader(streamReader)
                        ' The reply is read as one integer. Any failure gives the caller 0
                        ' instead, the same fallback MostRecentOrderId uses.
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using

        Catch e As Exception
            ErrorLog.WriteErrorLog(e, "SaveOrderEvent")
            Return 0
        End Try
    End Function
End Class
