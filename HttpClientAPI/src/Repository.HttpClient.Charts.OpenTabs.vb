' Fetches open bar tab chart data from the server's charts route, passing the record count and two
' report flags in the query string, and deserializes the JSON array straight from the response
' stream. Any failure, including a non-success status raised by EnsureSuccessStatusCode, is logged
' and turns into an empty list rather than an exception.
Imports System.Collections.Generic
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json

Partial Public Class Repository

    Public Async Function ChartOpenBarTabsData(recordCount As Integer,
                                        vatTax As Boolean,
                                        reportsIncludeGratuities As Boolean) As Task(Of IEnumerable(Of ChartOpenBarTabsInfo))
        Try
            Dim paramaters As String = ""
            paramaters += "recordCount=" & recordCount
            ' Booleans concatenate as the words True or False, so that is what the query carries.
            paramaters += "&vatTax=" & vatTax
            paramaters += "&reportsIncludeGratuities=" & reportsIncludeGratuities

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "charts/ChartOpenBarTabsData" & "?" & paramaters)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync(),
                        reader = New StreamReader(stream),
                        jreader = New JsonTextReader(reader)

                Return serializer.Deserialize(Of IEnumerable(Of ChartOpenBarTabsInfo))(jreader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ChartOpenBarTabsData")
            Return New List(Of ChartOpenBarTabsInfo)
        End Try
    End Function

End Class
