' Fetches prep printer device settings from the service's prepprinters endpoint and deserializes
' the JSON body directly from the response stream with the shared serializer. Any failure is
' logged and replaced with an empty list, so this method never throws to its caller.
Imports LormeTia
Imports Newtonsoft.Json
Imports System.IO
Imports SettingsHelpers

Partial Public Class Repository


    Public Async Function GetPrepPrinterDeviceSettings() As Task(Of IEnumerable(Of PrepPrinterDeviceSetting))

        Dim ret As IEnumerable(Of PrepPrinterDeviceSetting)

        Try
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "prepprinters/GetPrepPrinterDeviceSettings")
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New StreamReader(stream)
                    Using reader = New JsonTextReader(sr)
                        ret = serializer.Deserialize(Of IEnumerable(Of PrepPrinterDeviceSetting))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The caller cannot tell a failed request apart from a server that returned no
            ' settings, because both give an empty list.
            ret = New List(Of PrepPrinterDeviceSetting)
        End Try

        Return ret

    End Function

End Class
