' Wraps the server's settings endpoints for appearance and related data as async calls on the
' shared Repository class. Each method builds a URL from BaseAddress and a "settings/" path, sends
' a GET or a JSON POST through the shared HttpClient, and rejects non-success status codes. The
' response body is read as a stream and turned into the result type by the shared serializer. Any
' exception is written to ErrorLog and swallowed, and a fixed fallback value is returned, so
' callers never see a thrown error.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function GetAppTheme() As Task(Of AppTheme)

        Try
            Dim _HttpResponseMessage As HttpResponseMessage
            Dim _Stream As Stream

            ' The URL is plain string concatenation, so BaseAddress must already end with a slash
            ' for the path to join correctly.
            _HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/getapptheme")

            ' A non-2xx status throws here and lands in the Catch, so an error body from the
            ' server is never deserialized.
            _HttpResponseMessage.EnsureSuccessStatusCode()

            _Stream = Await _HttpResponseMessage.Content.ReadAsStreamAsync()

            ' The nested Using blocks dispose the JSON reader, the StreamReader and the stream
            ' even though Return leaves from the innermost block.
            Using _Stream
                Using sr = New StreamReader(_Stream)
                    Using jsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of AppTheme)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Unlike the other getters, failure yields Nothing, so callers must null-check the
            ' theme.
            Return Nothing
        End Try


    End Function

    Public Async Function GetTitleBar() As Task(Of TitleBar)

        Try
            Dim _HttpResponseMessage As HttpResponseMessage
            Dim _Stream As Stream

            _HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/gettitlebar")

            _HttpResponseMessage.EnsureSuccessStatusCode()

            _Stream = Await _HttpResponseMessage.Content.ReadAsStreamAsync()

            Using _Stream
                Using sr = New StreamReader(_Stream)
                    Using jsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of TitleBar)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure, callers get a default-constructed TitleBar instead of Nothing.
            Return New TitleBar
        End Try


    End Function

    Public Async Function SaveTitleBar(titleBar As TitleBar) As Task(Of Boolean)

        Try
            Dim _Json As String, _StringContent As StringContent
            Dim _HttpResponseMessage As HttpResponseMessage
            Dim _Stream As Stream

            ' The request body uses JsonConvert's default settings, not the shared serializer
            ' instance that reads responses.
            _Json = JsonConvert.SerializeObject(titleBar)

            _StringContent = New StringContent(_Json, System.Text.Encoding.UTF8, "application/json")

            _HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "settings/savetitlebar", _StringContent)

            _HttpResponseMessage.EnsureSuccessStatusCode()

            _Stream = Await _HttpResponseMessage.Content.ReadAsStreamAsync()

            Using _Stream
                Using sr = New StreamReader(_Stream)
                    Using jsonTextReader = New JsonTextReader(sr)
                        ' The response body is expected to be a bare JSON boolean, such as true.
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' False covers both a transport or HTTP failure and a server that answered false, so
            ' callers cannot tell them apart.
            Return False
        End Try


    End Function

    Public Async Function GetCloudServiceSettings() As Task(Of CloudServiceSettingsInfo)

        Try
            Dim _HttpResponseMessage As HttpResponseMessage
            Dim _Stream As Stream

            _HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/cloudservicesettings")

            _HttpResponseMessage.EnsureSuccessStatusCode()

            _Stream = Await _HttpResponseMessage.Content.ReadAsStreamAsync()

            Using _Stream
                Using sr = New StreamReader(_Stream)
                    Using jsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of CloudServiceSettingsInfo)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure, callers get a default-constructed settings object, mirroring
            ' GetTitleBar.
            Return New CloudServiceSettingsInfo
        End Try


    End Function

    Public Async Function SaveImageAndReturnId(bitmap As Image) As Task(Of Integer)

        Try
            Dim _Json As String, _StringContent As StringContent
            Dim _HttpResponseMessage As HttpResponseMessage
            Dim _Stream As Stream

            _Json = JsonConvert.SerializeObject(bitmap)

            _StringContent = New StringContent(_Json, System.Text.Encoding.UTF8, "application/json")

            ' The last path segment comes from GetAsyncMethodName applied to
            ' "SaveImageAndReturnId" rather than a literal route.
            _HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "settings/" & GetAsyncMethodName("SaveImageAndReturnId"), _StringContent)

            _HttpResponseMessage.EnsureSuccessStatusCode()

            _Stream = Await _HttpResponseMessage.Content.ReadAsStreamAsync()

            Using _Stream
                Using sr = New StreamReader(_Stream)
                    Using jsonTextReader = New JsonTextReader(sr)
                        ' The body is read as a bare JSON integer holding the new id.
                        Return serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failure returns 0, so a genuine id of 0 would be indistinguishable from an error.
            Return 0
        End Try

    End Function

End Class
