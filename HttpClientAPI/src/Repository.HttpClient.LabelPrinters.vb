' Fetches the label printer device settings from the "labelprinters" route with the shared
' HttpClient and serializer. Any failure is logged and replaced with an empty list.
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.IO
Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports LormeTia

Partial Public Class Repository


    Public Async Function GetLabelPrinterDeviceSettings() As Task(Of IEnumerable(Of LormeTia.LabelPrinterDeviceSetting))
        Try
            Dim resp = Await HttpClient.GetAsync(BaseAddress & "labelprinters/GetLabelPrinterDeviceSettings")
            resp.EnsureSuccessStatusCode()
            Using stream = Await resp.Content.ReadAsStreamAsync
                Using reader = New StreamReader(stream)
                    Using json = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of LormeTia.LabelPrinterDeviceSetting))(json)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' Non-success status codes and deserialization errors both end here.
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of LormeTia.LabelPrinterDeviceSetting)
        End Try

    End Function

End Class
