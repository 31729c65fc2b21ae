' Loads bar and regular item sales and modifier sales reports by sending a sql string to reports
' endpoints and deserializing the JSON rows. The four functions differ only in row type. Each
' escapes the sql into the query, sends a GET to BaseAddress plus reports/ plus the
' GetAsyncMethodName segment, and throws on a non-success status. It then deserializes the body
' through the shared serializer, and on any exception it logs and returns an empty list.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' GetAsyncMethodName is called with no argument, so the endpoint depends on that method's
    ''' default behaviour rather than on a literal here.
    ''' </summary>
    Public Async Function BarItemSalesReport(sql As String) As Task(Of IEnumerable(Of BarItemSalesReportInfo))
        Try
            ' EscapeDataString stops spaces, equals signs and ampersands in the statement from
            ' breaking the query; for example a b=1 is sent as a%20b%3D1.
            Dim queryString As String = "sql=" & Uri.EscapeDataString(sql)
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName() & "?" & queryString)
            ' A failing status throws before the body is read, so partial rows are never returned.
            response.EnsureSuccessStatusCode()

            Using dataStream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(dataStream)
                    Using reader As New JsonTextReader(sr)
                        ' The JSON array becomes a collection here, before the Using blocks close
                        ' the stream.
                        Dim model = serializer.Deserialize(Of IEnumerable(Of BarItemSalesReportInfo))(reader)
                        Return model
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure this returns an empty list, so callers cannot tell an error from a report
            ' with no rows.
            Return New List(Of BarItemSalesReportInfo)
        End Try
    End Function

    ''' <summary>
    ''' Bar modifier rows use the same request and fallback as bar items.
    ''' </summary>
    Public Async Function BarModifierSalesReport(sql As String) As Task(Of IEnumerable(Of BarModifierSalesReportInfo))
        Try
            Dim queryString As String = "sql=" & Uri.EscapeDataString(sql)
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName() & "?" & queryString)
            response.EnsureSuccessStatusCode()

            Using dataStream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(dataStream)
                    Using reader As New JsonTextReader(sr)
                        Dim model = serializer.Deserialize(Of IEnumerable(Of BarModifierSalesReportInfo))(reader)
                        Return model
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of BarModifierSalesReportInfo)
        End Try
    End Function

    ''' <summary>
    ''' Regular and retail item rows follow the identical pattern.
    ''' </summary>
    Public Async Function RegularAndRetailItemSalesReport(sql As String) As Task(Of IEnumerable(Of RegularAndRetailItemSalesReportInfo))
        Try
            Dim queryString As String = "sql=" & Uri.EscapeDataString(sql)
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName() & "?" & queryString)
            response.EnsureSuccessStatusCode()

            Using dataStream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(dataStream)
                    Using reader As New JsonTextReader(sr)
                        Dim model = serializer.Deserialize(Of IEnumerable(Of RegularAndRetailItemSalesReportInfo))(reader)
                        Return model
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of RegularAndRetailItemSalesReportInfo)
        End Try
    End Function

    ''' <summary>
    ''' Regular modifier rows complete the set with the same flow.
    ''' </summary>
    Public Async Function RegularModifierSalesReport(sql As String) As Task(Of IEnumerable(Of RegularModifierSalesReportInfo))
        Try
            Dim queryString As String = "sql=" & Uri.EscapeDataString(sql)
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName() & "?" & queryString)
            response.EnsureSuccessStatusCode()

            Using dataStream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(dataStream)
                    Using reader As New JsonTextReader(sr)
                        Dim model = serializer.Deserialize(Of IEnumerable(Of RegularModifierSalesReportInfo))(reader)
                        Return model
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of RegularModifierSalesReportInfo)
        End Try
    End Function

End Class
