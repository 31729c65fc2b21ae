' Reads values from the service's utilities endpoints: a server echo string, and settings looked
' up by key as a boolean, an integer or a double. Each method sends a GET to BaseAddress plus a
' path built from its own name, throws on a non-success status, then deserializes the JSON body
' with the shared serializer. Exceptions are logged and replaced by a fallback value rather than
' rethrown.
Imports System.Net.Http
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function DateTimeEcho() As Task(Of String)
        Try
            ' The path segment is whatever GetAsyncMethodName returns for this method's name, so
            ' renaming the method can change the endpoint called.
            Dim httpResponse = Await HttpClient.GetAsync(BaseAddress & "utilities/" & GetAsyncMethodName(NameOf(DateTimeEcho)))
            httpResponse.EnsureSuccessStatusCode()
            Using stream = Await httpResponse.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of String)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(DateTimeEcho), , 42)
            ' Callers get the literal text "error" instead of an exception, and a genuine reply
            ' with that text looks the same.
            Return "error"
        End Try
    End Function

    Public Async Function GetBool(ByVal settingKey As String) As Task(Of Boolean)
        Try
            ' NameOf yields the parameter name, so a key of Theme gives the query
            ' "settingKey=Theme". The key is inserted as given.
            Dim prms = $"{NameOf(settingKey)}={settingKey}"
            Dim httpResponse = Await HttpClient.GetAsync(BaseAddress & "utilities/" & GetAsyncMethodName(NameOf(GetBool)) + "?" + prms)
            httpResponse.EnsureSuccessStatusCode()
            Using stream = Await httpResponse.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(GetBool), , 62)
            ' A failed lookup reads as False, the same as a stored false.
            Return False
        End Try
    End Function

    Public Async Function GetBooleanID(ByVal settingKey As String) As Task(Of Integer)
        Try
            Dim prms = $"{NameOf(settingKey)}={settingKey}"
            Dim httpResponse = Await HttpClient.GetAsync(BaseAddress & "utilities/" & GetAsyncMethodName(NameOf(GetBooleanID)) + "?" + prms)
            httpResponse.EnsureSuccessStatusCode()
            Using stream = Await httpResponse.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(GetBooleanID), , 82)
            ' Nothing converts to 0 for an Integer result, so errors look the same as an ID of 0.
            Return Nothing
        End Try
    End Function

    Public Async Function GetNumeric(ByVal settingKey As String) As Task(Of Double)
        Try
            Dim prms = $"{NameOf(settingKey)}={settingKey}"
            Dim httpResponse = Await HttpClient.GetAsync(BaseAddress & "utilities/" & GetAsyncMethodName(NameOf(GetNumeric)) + "?" + prms)
            httpResponse.EnsureSuccessStatusCode()
            Using stream = Await httpResponse.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Double)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(GetNumeric), , 102)
            ' As in the other lookups, a failure yields 0, the same as a stored zero.
            Return 0
        End Try
    End Function


End Class
