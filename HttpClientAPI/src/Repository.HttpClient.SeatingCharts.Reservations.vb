' Wraps the server's seating-chart and reservation endpoints as async calls that all follow one
' path: build a JSON body or a query string, send it with the shared HttpClient to a path under
' BaseAddress, turn any non-success status into an exception, and deserialize the reply with the
' shared serializer. Each method catches every exception, passes it to WriteErrorLog under its own
' name and returns a fallback value instead of throwing. Callers therefore cannot tell a failure
' apart from a genuine reply that equals the fallback.
Imports System.Net.Http
Imports LormeTia
Imports LormeTia.Enums
Imports Newtonsoft.Json
Imports PosExtensionsStandard
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' Posts the reservation as JSON and returns the integer the server sends back. On any failure
    ''' it returns Nothing, which for Integer is 0, so a caller sees 0 both on errors and when the
    ''' server itself replies 0.
    ''' </summary>
    Public Async Function SaveReservation(reservation As Reservation) As Task(Of Integer)
        Try

            Dim settingsData = JsonConvert.SerializeObject(reservation)
            Dim stringContent = New StringContent(settingsData, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "seatingcharts/SaveReservation", stringContent)
            ' A non-2xx status throws here and jumps to the Catch. Without this, an error page
            ' would reach the deserializer instead of being logged.
            response.EnsureSuccessStatusCode()
            ' The JSON is read straight off the response stream rather than first being copied
            ' into a string. The nested Usings dispose the readers before the stream.
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New IO.StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "SaveReservation")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Any failure yields an empty list. Callers therefore get the same result from an error as
    ''' from a date range with no reservations.
    ''' </summary>
    Public Async Function GetReservations(reservationType As ReservationType, startDate As Date, endDate As Date) As Task(Of IEnumerable(Of Reservation))
        Try

            ' VB's & turns the enum into its underlying number. A member whose value is 2, for
            ' example, sends "reservationType=2".
            Dim getParams As String = "reservationType=" & reservationType
            ' The dates become invariant sortable text (yyyy-MM-ddTHH:mm:ss), which needs no
            ' URL-encoding and reads the same in any culture.
            getParams &= "&startDate=" & startDate.ToString("s", System.Globalization.CultureInfo.InvariantCulture)
            getParams &= "&endDate=" & endDate.ToString("s", System.Globalization.CultureInfo.InvariantCulture)
            ' Both operands are strings, so the + here concatenates just as & does.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "seatingcharts/GetReservations?" + getParams)
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New IO.StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of Reservation))(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "GetReservations")
            Return New List(Of Reservation)
        End Try

    End Function

    ''' <summary>
    ''' The delete is sent as a GET with the id in the query string. The server's Boolean is
    ''' returned, or False if anything fails.
    ''' </summary>
    Public Async Function DeleteSeatingChartDetail(seatingChartDetailsId As Integer) As Task(Of Boolean)
        Try

            Dim getParams As String = "seatingChartDetailsId=" & seatingChartDetailsId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "seatingcharts/DeleteSeatingChartDetail?" + getParams)
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New IO.StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "DeleteSeatingChartDetail")
            Return False
        End Try
    End Function

    Public Async Function DisableSeatingChart(seatingChartID As Integer, isDisabled As Boolean) As Task(Of Boolean)
        Try
            Dim getParams As String = "seatingChartID=" & seatingChartID
            ' VB renders the Boolean as the text "True" or "False" in the query string.
            getParams &= "&isDisabled=" & isDisabled

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "seatingcharts/DisableSeatingChart?" + getParams)
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New IO.StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "DisableSeatingChart")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Follows the same JSON-post path as SaveReservation but reads a Boolean reply. Any failure
    ''' returns False, the same value as a server reply of False.
    ''' </summary>
    Public Async Function UpdateSeatingChart(seatingChartInfo As SeatingChart) As Task(Of Boolean)
        Try

            Dim settingsData = JsonConvert.SerializeObject(seatingChartInfo)
            Dim stringContent = New StringContent(settingsData, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "seatingcharts/UpdateSeatingChart", stringContent)
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New IO.StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "UpdateSeatingChart")
            Return False
        End Try
    End Function

End Class
