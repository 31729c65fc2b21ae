' Sends menu modifier group and level data to a web service and reads back new ids, assignment
' lists, level lists and level names. Each method builds a POST body or a GET query string and
' calls an address made from BaseAddress, "menu/" and GetAsyncMethodName(). It then requires a
' success status and reads the JSON reply from the stream with the shared serializer. Any
' exception is logged through ErrorLog and swallowed, so callers receive a fallback value instead
' of an error.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository


    Public Async Function InsertModifierGroupAndReturnId(optionalGroup As OptionalGroup) As Task(Of Integer)

        Try

            Dim serialized_OptionalGroup = JsonConvert.SerializeObject(optionalGroup)

            Dim stringContent = New StringContent(serialized_OptionalGroup, encoding:=System.Text.Encoding.UTF8, "application/json")

            Dim response = Await HttpClient.PostAsync(BaseAddress + "menu/" + GetAsyncMethodName(), stringContent)

            ' A non-success status throws here and lands in the Catch block, so a server error
            ' returns 0, just as a network or parsing failure does.
            response.EnsureSuccessStatusCode()

            ' The reply is deserialized directly from the response stream, and the Using block
            ' disposes the reader chain once the value has been returned.
            Using stream = Await response.Content.ReadAsStreamAsync(),
                   streamReader As StreamReader = New StreamReader(stream),
                   JsonReader As JsonTextReader = New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of Integer)(JsonReader)
            End Using


        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex,,,)
            ' 0 is the failure value, so without the error log a caller cannot tell a failed
            ' insert from a reply that really was 0.
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Uses the same request and failure handling as InsertModifierGroupAndReturnId, but posts an
    ''' OptionalLevel instead of an OptionalGroup.
    ''' </summary>
    Public Async Function InsertModifierLevelAndReturnId(optionalLevel As OptionalLevel) As Task(Of Integer)

        Try

            Dim serialized_OptionalLevel = JsonConvert.SerializeObject(optionalLevel)

            Dim stringContent = New StringContent(serialized_OptionalLevel, encoding:=System.Text.Encoding.UTF8, "application/json")

            Dim response = Await HttpClient.PostAsync(BaseAddress + "menu/" + GetAsyncMethodName(), stringContent)

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync(),
                  streamReader As StreamReader = New StreamReader(stream),
                  JsonReader As JsonTextReader = New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of Integer)(JsonReader)
            End Using


        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex,,,)
            Return 0
        End Try
    End Function


    Public Async Function RegularMenuModifierAssignments(optionalGroupId As Integer) _
                        As Task(Of IEnumerable(Of MenuModifierMappingEditorInfo))
        Try

            ' The id is appended as plain digits, so an optionalGroupId of 42 produces the query
            ' "optionalGroupId=42" after the "?".
            Dim _queryString As String = "optionalGroupId=" & optionalGroupId

            Dim response = Await HttpClient.GetAsync(BaseAddress + "menu/" + GetAsyncMethodName() & "?" & _queryString)

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync(),
                  streamReader As StreamReader = New StreamReader(stream),
                  JsonReader As JsonTextReader = New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of IEnumerable(Of MenuModifierMappingEditorInfo))(JsonReader)

            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex,,,)
            ' On failure an empty list is returned rather than Nothing, so callers can enumerate
            ' the result without a null check, but a failure looks the same as having no
            ' assignments.
            Return New List(Of MenuModifierMappingEditorInfo)
        End Try
    End Function


    Public Async Function RegularMenuModifierLevels(Optional skipImages As Boolean = False) _
                        As Task(Of IEnumerable(Of OptionalLevel))
        Try

            ' Concatenating a Boolean writes its string form, so the default False sends
            ' "skipImages=False".
            Dim _queryString As String = "skipImages=" & skipImages

            Dim response = Await HttpClient.GetAsync(BaseAddress + "menu/" + GetAsyncMethodName() & "?" & _queryString)

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync(),
                  streamReader As StreamReader = New StreamReader(stream),
                  JsonReader As JsonTextReader = New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of IEnumerable(Of OptionalLevel))(JsonReader)

            End Using


        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex,,,)
            Return New List(Of OptionalLevel)
        End Try
    End Function

    Public Async Function GetModifierLevelName(optionalLevelId As Integer) As Task(Of String)
        Try

            ' Follows the same GET pattern as the methods above, with the level id as the only
            ' query parameter.
            Dim _queryString As String = "optionalLevelId=" & optionalLevelId

            Dim response = Await HttpClient.GetAsync(BaseAddress + "menu/" + GetAsyncMethodName() & "?" & _queryString)

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync(),
                  streamReader As StreamReader = New StreamReader(stream),
                  JsonReader As JsonTextReader = New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of String)(JsonReader)

            End Using


        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex,,,)
            ' On any failure the literal text "error" is returned in place of a name, so a level
            ' actually named that looks the same as a failed call.
            Return "error"
        End Try
    End Function

End Class
