' Reads typed settings and button settings from a web service and sends a signature slip to it,
' all over HTTP GET. Every method builds a query string, appends it to BaseAddress plus a route,
' checks the status, and deserializes the JSON body through the shared serializer. The settings
' routes take their last segment from GetAsyncMethodName, while the signature slip uses a fixed
' creditcards path. Any exception, whether from the network, a non-success status or bad JSON, is
' logged through ErrorLog and swallowed. A fallback value is returned instead, so callers cannot
' tell a failure from a real value equal to that fallback.
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports System
Imports System.Net.Http
Imports System.Threading.Tasks

Partial Public Class Repository

    Public Async Function BooleanSetting(settingKey As String, Optional defaultValue As Boolean = False) As Task(Of Boolean)
        Try
            Dim stringData As String = "settingKey=" & settingKey
            ' VB's & turns the Boolean into "True" or "False", so a key of "X" gives
            ' "settingKey=X&defaultValue=False". Unlike StringSetting, the key is added without
            ' URL encoding.
            stringData &= "&defaultValue=" & defaultValue

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/" & GetAsyncMethodName("BooleanSetting") & "?" & stringData)

            response.EnsureSuccessStatusCode() ' Throw if not a success code.

            Using contentStream As System.IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New System.IO.StreamReader(contentStream)
                    Using jsonTextReader As New Newtonsoft.Json.JsonTextReader(sr)
                        ' The body is expected to be a single JSON boolean such as true.
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The fallback is False even when the caller passed True as defaultValue.
            Return False
        End Try
    End Function

    Public Async Function SaveSignatureSlip(orderId As Integer, signatureSlip As String) As Task(Of Boolean)
        Try
            Dim stringData As String = "orderId=" & orderId
            ' Encoding keeps characters such as &, = or spaces inside the slip from splitting or
            ' altering the query.
            stringData &= "&signatureSlip=" & System.Net.WebUtility.UrlEncode(signatureSlip)

            ' This route is fixed text rather than built with GetAsyncMethodName.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "creditcards/SaveSignatureSlip?" & stringData)

            response.EnsureSuccessStatusCode() ' Throw if not a success code.

            Using contentStream As System.IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New System.IO.StreamReader(contentStream)
                    Using jsonTextReader As New Newtonsoft.Json.JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function StringSetting(settingKey As String, Optional defaultValue As String = "") As Task(Of String)
        Try
            ' Both values are URL-encoded, so an empty default is sent as "defaultValue=".
            Dim stringData As String = "settingKey=" & System.Net.WebUtility.UrlEncode(settingKey)
            stringData &= "&defaultValue=" & System.Net.WebUtility.UrlEncode(defaultValue)

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/" & GetAsyncMethodName("StringSetting") & "?" & stringData)

            response.EnsureSuccessStatusCode() ' Throw if not a success code.

            Using contentStream As System.IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New System.IO.StreamReader(contentStream)
                    Using jsonTextReader As New Newtonsoft.Json.JsonTextReader(sr)
                        ' A JSON null body deserializes to Nothing rather than to an empty string.
                        Return serializer.Deserialize(Of String)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The fallback is the empty string, not the defaultValue the caller supplied.
            Return ""
        End Try
    End Function

    Public Async Function TimeSetting(settingKey As String) As Task(Of DateTime)
        Try
            Dim stringData As String = "settingKey=" & settingKey

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/" & GetAsyncMethodName("TimeSetting") & "?" & stringData)

            response.EnsureSuccessStatusCode() ' Throw if not a success code.

            Using contentStream As System.IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New System.IO.StreamReader(contentStream)
                    Using jsonTextReader As New Newtonsoft.Json.JsonTextReader(sr)
                        Return serializer.Deserialize(Of DateTime)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure the current local time is returned, which looks like a valid time to
            ' callers.
            Return Now
        End Try
    End Function

    Public Async Function GetButtonSettings(itemType As eItemTypeId, itemId As Integer) As Task(Of ButtonSettingsInfo)
        Try
            ' Concatenating the enum with & writes its underlying number, so the query carries
            ' something like "itemType=2&itemId=7".
            Dim stringData As String = "itemType=" & itemType
            stringData &= "&itemId=" & itemId

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "settings/" & GetAsyncMethodName("GetButtonSettings") & "?" & stringData)

            response.EnsureSuccessStatusCode() ' Throw if not a success code.

            Using contentStream As System.IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New System.IO.StreamReader(contentStream)
                    Using jsonTextReader As New Newtonsoft.Json.JsonTextReader(sr)
                        Return serializer.Deserialize(Of ButtonSettingsInfo)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A new, unfilled instance is returned, so callers never receive Nothing from a failed
            ' call.
            Return New ButtonSettingsInfo
        End Try
    End Function

End Class
