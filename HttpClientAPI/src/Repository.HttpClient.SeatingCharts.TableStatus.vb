' Wraps the seating chart endpoints of a web API as asynchronous calls that share one pattern:
' build a URL from BaseAddress, send a GET or POST through the shared HttpClient, reject
' non-success status codes, and stream the JSON body through the shared serializer into the return
' type. Every exception raised in the Try block, a non-success status included, is written to
' ErrorLog and replaced by a fallback value, so these methods do not throw to their callers.
' Because the fallbacks are ordinary values (an empty list, False, 0, True), a caller cannot tell
' a failed call from a real server answer of the same value.
Imports Newtonsoft.Json
Imports System.Text
Imports LormeTia
Imports SettingsHelpers
Imports System.IO
Imports System.Net.Http
Imports System.Threading.Tasks.Task

Partial Public Class Repository

    ''' <summary>
    ''' BaseAddress must end with a slash, because the path is appended to it with no separator.
    ''' </summary>
    Public Async Function GetSeatingChartDetails() As Threading.Tasks.Task(Of System.Collections.Generic.IEnumerable(Of LormeTia.SeatingChartDetail))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}seatingcharts/seatingchartdetails")
            ' A non-success status throws here, so control goes to the Catch block and an error
            ' body is never parsed.
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(streamReader)
                        ' Deserializing straight from the stream avoids holding the whole body as
                        ' a string. Returning inside the Using blocks still disposes the reader
                        ' and the stream. A JSON null body yields Nothing, not an empty list.
                        Return serializer.Deserialize(Of System.Collections.Generic.IEnumerable(Of LormeTia.SeatingChartDetail))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Returning an empty list rather than Nothing lets callers loop over the result
            ' without a null check.
            Return New System.Collections.Generic.List(Of LormeTia.SeatingChartDetail)
        End Try
    End Function

    Public Async Function GetTableStatusDefinitions(includeDisabled As Boolean) As Threading.Tasks.Task(Of System.Collections.Generic.IEnumerable(Of LormeTia.TableStatusDefinition))
        Try
            ' Visual Basic writes the Boolean as True or False, so passing True builds
            ' includeDisabled=True.
            Dim qsa As String = $"includeDisabled={includeDisabled}"
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}seatingcharts/tablestatusdefinitions?{qsa}")
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of System.Collections.Generic.IEnumerable(Of LormeTia.TableStatusDefinition))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New System.Collections.Generic.List(Of LormeTia.TableStatusDefinition)
        End Try
    End Function

    Public Async Function UpdateTableStatusDefinition(tableStatusDefinition As LormeTia.TableStatusDefinition) As Threading.Tasks.Task(Of Boolean)
        Try
            Dim json As String = JsonConvert.SerializeObject(tableStatusDefinition)
            ' The definition goes out as a UTF-8 JSON body, and the server's JSON Boolean reply
            ' becomes the result.
            Dim httpContent As StringContent = New StringContent(json, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync($"{BaseAddress}seatingcharts/{GetAsyncMethodName()}", httpContent)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' False covers both a negative server reply and any exception, so a False result does
            ' not show which one happened.
            Return False
        End Try
    End Function

    Public Async Function GetNewSeatingChartId() As Threading.Tasks.Task(Of Integer)
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}seatingcharts/{GetAsyncMethodName()}")
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failure returns 0, which looks the same as a server that actually answered 0.
            Return 0
        End Try
    End Function

    Public Async Function GetTableInUse(seatingChartDetailsId As Integer) As Threading.Tasks.Task(Of Boolean)
        Try
            Dim qsa As String = $"seatingChartDetailsId={seatingChartDetailsId}"
            ' The id travels in the query string, so an id of 7 requests
            ' gettableinuse?seatingChartDetailsId=7.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync($"{BaseAddress}seatingcharts/gettableinuse?{qsa}")
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Any failure reports the table as in use, so a table whose state is unknown is
            ' treated as occupied.
            Return True
        End Try
    End Function

End Class
