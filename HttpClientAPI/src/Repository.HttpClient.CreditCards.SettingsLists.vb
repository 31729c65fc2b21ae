' Fetches seating-chart details, typed location settings and an original card amount from a web
' API, each with a GET request to a path appended to BaseAddress. Every method follows the same
' path: it checks the HTTP status, streams the JSON body through the class's shared serializer,
' and returns the result. Any exception is logged through ErrorLog and replaced with a fallback
' value. The fallback differs by method: Nothing for seating charts, an empty list for settings,
' and 0 for the amount.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports PosExtensionsStandard

Partial Public Class Repository


    ''' <summary>
    ''' Unlike the settings getters below, a failure here returns Nothing rather than an empty
    ''' sequence, so callers must check for Nothing before enumerating.
    ''' </summary>
    Public Async Function RefreshSeatingChartDetails() As Task(Of IEnumerable(Of SeatingChartDetail))
        Try
            ' BaseAddress is joined by plain string concatenation, so it must already end with "/"
            ' or the path merges into its last segment.
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "seatingcharts/refreshseatingchartdetails")
                ' A non-2xx status throws here and lands in the Catch. HTTP errors therefore get
                ' the same logging and fallback as network or JSON failures.
                response.EnsureSuccessStatusCode()
                Using inputStream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As StreamReader = New StreamReader(inputStream)
                        Using reader = New JsonTextReader(sr)
                            ' The whole body is read into the result before Return leaves the
                            ' nested Using blocks, which then dispose the reader, stream reader,
                            ' stream and response in that order.
                            Dim data = serializer.Deserialize(Of IEnumerable(Of SeatingChartDetail))(reader)
                            Return data
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    Public Async Function GetNumericSettings() As Task(Of IEnumerable(Of LocationSettingsNumeric))
        Try
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/NumericSettings")
                response.EnsureSuccessStatusCode()
                Using inputStream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As StreamReader = New StreamReader(inputStream)
                        Using reader = New JsonTextReader(sr)
                            Dim data = serializer.Deserialize(Of IEnumerable(Of LocationSettingsNumeric))(reader)
                            Return data
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Returning an empty list lets callers enumerate without a null check, but it also
            ' means a failed call looks the same as a location with no numeric settings.
            Return New List(Of LocationSettingsNumeric)
        End Try

    End Function

    Public Async Function GetBooleanSettings() As Task(Of IEnumerable(Of LocationSettingsBoolean))
        Try
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/BooleanSettings")
                response.EnsureSuccessStatusCode()
                Using inputStream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As StreamReader = New StreamReader(inputStream)
                        Using reader = New JsonTextReader(sr)
                            Dim data = serializer.Deserialize(Of IEnumerable(Of LocationSettingsBoolean))(reader)
                            Return data
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of LocationSettingsBoolean)
        End Try

    End Function

    Public Async Function GetStringSettings() As Task(Of IEnumerable(Of LocationSettingsString))
        Try
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/StringSettings")
                response.EnsureSuccessStatusCode()
                Using inputStream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As StreamReader = New StreamReader(inputStream)
                        Using reader = New JsonTextReader(sr)
                            Dim data = serializer.Deserialize(Of IEnumerable(Of LocationSettingsString))(reader)
                            Return data
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of LocationSettingsString)
        End Try

    End Function

    ''' <summary>
    ''' The result is the amount the endpoint reports for the given order and card digits, read as a
    ''' bare JSON number.
    ''' </summary>
    Public Async Function GetOriginalAmountDatacap(orderId As Integer, card4 As Integer) As Task(Of Double)
        Try



            ' With orderId 42 and card4 1234, the query becomes "orderId=42&card4=1234". The card
            ' digits are sent as integer text, so 0123 travels as "123".
            Dim querystring As String = "orderId=" & orderId
            querystring += "&card4=" & card4

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "creditcards/GetOriginalAmountDatacap?" & querystring)
                response.EnsureSuccessStatusCode()
                Using inputStream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As StreamReader = New StreamReader(inputStream)
                        Using reader = New JsonTextReader(sr)
                            Dim data = serializer.Deserialize(Of Double)(reader)
                            Return data
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failure yields 0, which callers cannot tell apart from a genuine zero amount
            ' without checking the error log.
            Return 0
        End Try

    End Function



End Class
