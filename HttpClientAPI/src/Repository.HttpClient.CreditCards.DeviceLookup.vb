' Fetches one device record by numeric id from the credit-cards endpoint, using the Repository's
' shared HttpClient, BaseAddress and Json.NET serializer. Any failure is logged and returns
' Nothing.
Imports Newtonsoft.Json
Imports System.Net.Http
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function DCDirectDevice(ByVal deviceId As Integer) As Task(Of DCDirectDevice)
        Try
            Dim response = Await httpClient.GetAsync(BaseAddress & "creditcards/dcdirectdevice?deviceid=" & deviceId)
            ' A non-success status throws here, so the error goes to the Catch below and the body
            ' is never deserialized.
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(stream)
                    Using reader = New JsonTextReader(sr)
                        Dim obj = serializer.Deserialize(Of DCDirectDevice)(reader)
                        Return obj
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function


End Class
