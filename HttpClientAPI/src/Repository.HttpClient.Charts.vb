' Sends a chart request to the charts endpoint as a JSON POST body and reads the daily sales
' series back from the response stream. It uses the class's HttpClient, base address and
' serializer, as the order total methods do.
Imports Newtonsoft.Json
Imports LormeTia
Imports System.Net.Http
Imports Newtonsoft.Json.Linq
Imports System.IO
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function ChartSalesByDay(dto As DataServiceDTOs.ChartSalesByDayDTO) As Task(Of IEnumerable(Of ChartSalesByDayInfo))

        Try

            Dim json = Newtonsoft.Json.JsonConvert.SerializeObject(dto)

            Dim content As New StringContent(json, System.Text.Encoding.UTF8, "application/json")

            Dim response = Await HttpClient.PostAsync(BaseAddress + "charts/ChartSalesByDay", content)

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()

                Using sr = New StreamReader(stream)

                    Using reader = New JsonTextReader(sr)

                        Return serializer.Deserialize(Of IEnumerable(Of ChartSalesByDayInfo))(reader)

                    End Using

                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Any failure, including a non-success status, is logged and gives an empty list, so a
            ' failed call looks like a period with no sales.
            Return New List(Of ChartSalesByDayInfo)
        End Try

    End Function

End Class
