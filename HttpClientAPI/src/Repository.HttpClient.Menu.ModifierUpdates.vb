' Posts edits of four kinds of menu record to the service and returns the integer it answers. Each
' method serializes its argument with JsonConvert and POSTs it as UTF-8 JSON to BaseAddress plus
' "menu/" plus GetAsyncMethodName(). It then requires a success status and deserializes the
' response body into an Integer with the shared serializer. Any exception along that path is
' written to the error log and becomes a result of 0, so these calls do not throw to their
' callers.
Imports LormeTia
Imports System.Text
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.Runtime.CompilerServices

Partial Public Class Repository
#Region "Update"
    Public Async Function UpdateBarModifier(barModifier As BarOptional) As Task(Of Integer)
        Dim result As Integer
        Try
            Dim serialized = JsonConvert.SerializeObject(barModifier)
            ' The charset and the media type go out in the Content-Type header along with the JSON
            ' body.
            Dim content = (New StringContent(serialized, Encoding.UTF8, "application/json"))
            ' The endpoint's last segment comes from GetAsyncMethodName() rather than a literal,
            ' so the requested URL depends on that helper's result.
            Using response = Await HttpClient.PostAsync(BaseAddress & "menu/" & GetAsyncMethodName(), content)
                ' A non-success status throws HttpRequestException here, so the body is not read
                ' and the Catch below returns 0.
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using sr = New IO.StreamReader(stream)
                        Using jsonTextReader = New Newtonsoft.Json.JsonTextReader(sr)
                            ' The Integer is read straight from the response stream without first
                            ' buffering the body as a string; a body that is not a JSON integer
                            ' throws and also yields 0.
                            result = serializer.Deserialize(Of Integer)(jsonTextReader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' The failure value 0 is also a value the service could return, so the result alone
            ' does not show which case happened.
            result = 0
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Same pipeline as UpdateBarModifier with a different posted type; a change to the pipeline
    ''' has to be repeated in all four methods.
    ''' </summary>
    Public Async Function UpdateBarPrep(barPrep As BarPrep) As Task(Of Integer)
        Dim result As Integer
        Try
            Dim serialized = JsonConvert.SerializeObject(barPrep)
            Dim content = (New StringContent(serialized, Encoding.UTF8, "application/json"))
            Using response = Await HttpClient.PostAsync(BaseAddress & "menu/" & GetAsyncMethodName(), content)
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using sr = New IO.StreamReader(stream)
                        Using jsonTextReader = New Newtonsoft.Json.JsonTextReader(sr)
                            result = serializer.Deserialize(Of Integer)(jsonTextReader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            result = 0
        End Try
        Return result
    End Function
    Public Async Function UpdateModifier(modifierItem As _Optional) As Task(Of Integer)
        Dim result As Integer
        Try
            Dim serialized = JsonConvert.SerializeObject(modifierItem)
            Dim content = (New StringContent(serialized, Encoding.UTF8, "application/json"))
            Using response = Await HttpClient.PostAsync(BaseAddress & "menu/" & GetAsyncMethodName(), content)
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using sr = New IO.StreamReader(stream)
                        Using jsonTextReader = New Newtonsoft.Json.JsonTextReader(sr)
                            result = serializer.Deserialize(Of Integer)(jsonTextReader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            result = 0
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Timeouts and connection errors from PostAsync are caught by the same handler and also return
    ''' 0.
    ''' </summary>
    Public Async Function UpdateModifierGroup(modifierGroup As OptionalGroup) As Task(Of Integer)
        Dim result As Integer
        Try
            Dim serialized = JsonConvert.SerializeObject(modifierGroup)
            Dim content = (New StringContent(serialized, Encoding.UTF8, "application/json"))
            Using response = Await HttpClient.PostAsync(BaseAddress & "menu/" & GetAsyncMethodName(), content)
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using sr = New IO.StreamReader(stream)
                        Using jsonTextReader = New Newtonsoft.Json.JsonTextReader(sr)
                            result = serializer.Deserialize(Of Integer)(jsonTextReader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            result = 0
        End Try
        Return result
    End Function
#End Region
End Class
