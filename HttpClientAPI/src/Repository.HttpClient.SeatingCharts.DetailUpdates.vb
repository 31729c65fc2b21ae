' Sends seating-chart changes to the web API and reads seating charts back. A full detail is
' posted as a JSON body, a move or resize goes out as a GET query string, and the chart list is
' fetched with a plain GET; each reply is read as JSON through the shared serializer. Every method
' catches any exception, logs it and returns a fallback (False or an empty list) instead of
' throwing, so callers see a failure only through that value.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.Globalization
Imports System.IO
Imports System.Net.Http
Imports System.Text


Partial Public Class Repository

    Public Async Function UpdateSeatingChartDetail(seatingChartDetail As SeatingChartDetail) As Task(Of Boolean)
        Try
            ' Serialized with JsonConvert's default settings, not with the shared serializer that
            ' reads the reply.
            Dim strSeatingChartDetail = JsonConvert.SerializeObject(seatingChartDetail)
            Dim stringContent = New StringContent(strSeatingChartDetail, Encoding.UTF8, "application/json")
            Dim responseMessage As HttpResponseMessage = Await HttpClient.PostAsync($"{BaseAddress}seatingcharts/UpdateSeatingChartDetail", stringContent)
            ' A non-success status throws here, which lands in the Catch and yields False, the
            ' same value as a server reply of false.
            responseMessage.EnsureSuccessStatusCode
            Using responseStream As Stream = Await responseMessage.Content.ReadAsStreamAsync
                Using streamReader As StreamReader = New StreamReader(responseStream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function


    Public Async Function UpdateSeatingChartPositionXY(seatingChartDetailsId As Integer, positionX As Double, positionY As Double, width As Double, height As Double) As Task(Of Boolean)
        Try
            ' Sent as a GET query string. Each Double is converted to text with the invariant
            ' culture, so the decimal separator does not depend on the machine's number format.
            Dim qsStr = "seatingChartDetailsId=" & seatingChartDetailsId
            qsStr &= "&positionX=" & positionX.ToString(CultureInfo.InvariantCulture)
            qsStr &= "&positionY=" & positionY.ToString(CultureInfo.InvariantCulture)
            qsStr &= "&width=" & width.ToString(CultureInfo.InvariantCulture)
            qsStr &= "&height=" & height.ToString(CultureInfo.InvariantCulture)
            Dim responseMessage As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}seatingcharts/UpdateSeatingChartPositionXY?{qsStr}")
            responseMessage.EnsureSuccessStatusCode
            Using responseStream As Stream = Await responseMessage.Content.ReadAsStreamAsync
                Using streamReader As StreamReader = New StreamReader(responseStream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function


    Public Async Function GetSeatingCharts() As Task(Of IEnumerable(Of SeatingChart))
        Try
            Dim responseMessage As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}seatingcharts/seatingcharts")
            responseMessage.EnsureSuccessStatusCode
            ' The nested Using blocks dispose the JSON reader, the text reader and the response
            ' stream, in that order, once the value has been deserialized.
            Using responseStream As Stream = Await responseMessage.Content.ReadAsStreamAsync
                Using streamReader As StreamReader = New StreamReader(responseStream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of SeatingChart))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failure returns an empty list rather than Nothing, so callers can enumerate the
            ' result on this path without a null check.
            Return New List(Of SeatingChart)
        End Try
    End Function


End Class
