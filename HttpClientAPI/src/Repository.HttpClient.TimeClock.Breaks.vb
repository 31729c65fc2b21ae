' Wraps timeclock web endpoints for cash drawers, time sheets and breaks. Each method builds its
' URL from BaseAddress, "timeclock/" and GetAsyncMethodName, then sends either a GET with query
' parameters or a POST with a JSON body. The reply is read through the shared serializer. Any
' exception, whether from the network, a non-success status or unreadable JSON, is passed to
' WriteErrorLog and turned into a fixed fallback value (False, Nothing or 0), so callers see
' failure only as that value.
Imports LormeTia
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.IO
Imports SettingsHelpers


Partial Public Class Repository

    ''' <summary>
    ''' Returns the Boolean the server sends back, or False when any step throws.
    ''' </summary>
    Public Async Function SaveCashDrawer(cashDrawerId As Integer, timeSheetId As Integer) As Task(Of Boolean)

        Try

            Dim Params As String
            ' Integers need no URL escaping, so plain concatenation is enough: ids 5 and 12 give
            ' "cashDrawerId=5&timeSheetId=12".
            Params = "cashDrawerId=" & cashDrawerId
            Params = Params & "&timeSheetId=" & timeSheetId

            Dim Response = Await HttpClient.GetAsync(BaseAddress & "timeclock/" & GetAsyncMethodName & "?" & Params)
            ' A non-2xx status throws here, so an error body is never deserialized; the Catch
            ' turns it into False.
            Response.EnsureSuccessStatusCode()
            ' The body is streamed straight into JsonTextReader instead of being read into a
            ' string first. The nested Using blocks dispose the reader, the stream reader and the
            ' stream even though Return exits from inside them.
            Using responseStream = Await Response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(responseStream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Async Function UpdateTimeSheetRecord(ByVal timeSheetRecord As TimeSheet) As Task(Of Boolean)

        Try

            ' The request body is built with JsonConvert rather than with the shared serializer
            ' instance that reads the reply.
            Dim JsonString As String = JsonConvert.SerializeObject(timeSheetRecord)
            Dim Content As New StringContent(JsonString, Text.Encoding.UTF8, "application/json")

            ' POST sends the record in the body, so unlike the other methods there is no query
            ' string.
            Dim Response = Await HttpClient.PostAsync(BaseAddress & "timeclock/" & GetAsyncMethodName, Content)
            Response.EnsureSuccessStatusCode()
            Using responseStream = Await Response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(responseStream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Yields the server's string, or Nothing on failure, so callers must check for Nothing before
    ''' use.
    ''' </summary>
    Public Async Function GetTimeSheetThirdPartyId(ByVal timeSheetId As Integer) As Task(Of String)

        Try

            Dim Params As String
            Params = "timeSheetId=" & timeSheetId

            Dim Response = Await HttpClient.GetAsync(BaseAddress & "timeclock/" & GetAsyncMethodName & "?" & Params)
            Response.EnsureSuccessStatusCode()
            Using responseStream = Await Response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(responseStream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of String)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' StartBreak is keyed by time sheet id, while EndBreak is keyed by break id.
    ''' </summary>
    Public Async Function StartBreak(timeSheetId As Integer) As Task(Of Integer)

        Try

            Dim Params As String
            Params = "timeSheetId=" & timeSheetId

            Dim Response = Await HttpClient.GetAsync(BaseAddress & "timeclock/" & GetAsyncMethodName & "?" & Params)
            Response.EnsureSuccessStatusCode()
            Using responseStream = Await Response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(responseStream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' A failed call returns 0, the same value the server could send itself.
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Returns the server's Integer for the given break id, or 0 when any step throws.
    ''' </summary>
    Public Async Function EndBreak(timeSheetBreakId As Integer) As Task(Of Integer)

        Try

            Dim Params As String
            Params = "timeSheetBreakId=" & timeSheetBreakId

            Dim Response = Await HttpClient.GetAsync(BaseAddress & "timeclock/" & GetAsyncMethodName & "?" & Params)
            Response.EnsureSuccessStatusCode()
            Using responseStream = Await Response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(responseStream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try

    End Function


End Class
