' Fetches inventory usage chart data for a given number of days from the web API. The JSON
' response is streamed straight into a list through the Repository's shared serializer. Any
' failure is logged and turns into Nothing.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers


Partial Public Class Repository

    Public Async Function InventoryUsageCurrentBusinessDay(days As Integer) As Task(Of IEnumerable(Of InventoryUsageChartData))

        Try

            ' With days = 7 the query ends in ?days=7. No range check is made, so zero or negative
            ' values are sent as they are.
            Dim url As String = Me.baseAddress & "inventory/" & GetAsyncMethodName(NameOf(InventoryUsageCurrentBusinessDay)) & "?days=" & CStr(days)

            Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(url)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(stream)
                    Using _json As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of List(Of InventoryUsageChartData))(_json)
                    End Using

                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing

        End Try

    End Function

End Class
