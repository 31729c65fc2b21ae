' Requests sales chart data per POS station from the service's charts endpoint, passing the VAT
' and gratuity flags as query values, and streams the JSON reply into ChartSalesByPosStationInfo
' records through the shared serializer.
Imports Newtonsoft.Json
Imports LormeTia
Imports System.IO
Imports System.Net.Http
Imports SettingsHelpers

Partial Public Class Repository

#Region " Charts "

    Public Async Function ChartSalesByPosStationData(vatTax As Boolean, reportsIncludeGratuities As Boolean) As Task(Of IEnumerable(Of ChartSalesByPosStationInfo))
        Try
            ' Concatenating a Boolean yields "True" or "False", so the query reads, for example,
            ' vatTax=True&reportsIncludeGratuities=False.
            Dim strQuery As String = "vatTax=" & vatTax
            strQuery &= "&reportsIncludeGratuities=" & reportsIncludeGratuities

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "charts/ChartSalesByPosStationData?" & strQuery)
            ' A non-success status throws here and lands in the Catch, so callers get an empty
            ' list instead of an exception.
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of ChartSalesByPosStationInfo))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ChartSalesByPosStationData")
            Return New List(Of ChartSalesByPosStationInfo)
        End Try
    End Function

#End Region

End Class
