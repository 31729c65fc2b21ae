' Fetches SQL-driven report lists from the service's "reports/" routes, passing the caller's SQL
' text as one escaped query parameter. Each method names its route and its log entry with NameOf,
' so renaming a method also changes the path handed to GetAsyncMethodName and the label written to
' ErrorLog. The result goes into a local res that the Try and the Catch each assign. A single
' Return after the Try hands it back, so failures end as an empty list rather than an exception.
Imports LormeTia
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.IO
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function RetailItemsSummaryReport(sql As String) As Task(Of IEnumerable(Of RetailItemsSummaryReportInfo))
        ' Left unassigned here; either the deserialized list or the empty list from the Catch
        ' fills it before the Return.
        Dim res As IEnumerable(Of RetailItemsSummaryReportInfo)
        Try
            ' Uri.EscapeDataString turns spaces, & and = into percent codes so the whole SQL text
            ' arrives as one value. Nothing throws here and ends in the Catch.
            Dim queryString = "sql=" & Uri.EscapeDataString(sql)
            ' Only this method wraps the response in Using, disposing it after the body is read;
            ' the methods below do not wrap it.
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName(NameOf(RetailItemsSummaryReport)) & "?" & queryString)

                ' A non-success status throws here, skipping deserialization and landing in the
                ' Catch.
                response.EnsureSuccessStatusCode()
                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using reader As New JsonTextReader(sr)
                            ' If the body is the JSON null, Deserialize yields Nothing and res is
                            ' returned as Nothing, not as an empty list.
                            res = serializer.Deserialize(Of IEnumerable(Of RetailItemsSummaryReportInfo))(reader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(RetailItemsSummaryReport))
            ' An empty list makes a failed call look the same as a report with no rows.
            res = New List(Of RetailItemsSummaryReportInfo)
        End Try

        Return res
    End Function
    Public Async Function InventoryPhysicalCountReport(sql As String) As Task(Of IEnumerable(Of InventoryPhysicalCountReportInfo))
        Dim res As IEnumerable(Of InventoryPhysicalCountReportInfo)
        Try
            Dim queryString = "sql=" & Uri.EscapeDataString(sql)
            ' Same pattern as RetailItemsSummaryReport, but the response is not held in a Using
            ' block.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName(NameOf(InventoryPhysicalCountReport)) & "?" & queryString)

            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        res = serializer.Deserialize(Of IEnumerable(Of InventoryPhysicalCountReportInfo))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(InventoryPhysicalCountReport))
            res = New List(Of InventoryPhysicalCountReportInfo)
        End Try

        Return res
    End Function
    Public Async Function DiscountDefinitionsReport(sql As String) As Task(Of IEnumerable(Of DiscountDefinitionsReportInfo))
        Dim res As IEnumerable(Of DiscountDefinitionsReportInfo)
        Try
            Dim queryString = "sql=" & Uri.EscapeDataString(sql)
            ' The route name comes from NameOf, so the server route must match this method's name
            ' exactly.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName(NameOf(DiscountDefinitionsReport)) & "?" & queryString)

            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        res = serializer.Deserialize(Of IEnumerable(Of DiscountDefinitionsReportInfo))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(DiscountDefinitionsReport))
            res = New List(Of DiscountDefinitionsReportInfo)
        End Try

        Return res
    End Function
    Public Async Function DiscountDetailsReport(sql As String) As Task(Of IEnumerable(Of DiscountDetailsReportInfo))
        Dim res As IEnumerable(Of DiscountDetailsReportInfo)
        Try
            Dim queryString = "sql=" & Uri.EscapeDataString(sql)
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName(NameOf(DiscountDetailsReport)) & "?" & queryString)

            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        res = serializer.Deserialize(Of IEnumerable(Of DiscountDetailsReportInfo))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(DiscountDetailsReport))
            res = New List(Of DiscountDetailsReportInfo)
        End Try

        Return res
    End Function
    ''' <summary>
    ''' Same request and fallback flow as the methods above, differing only in route and row type.
    ''' </summary>
    Public Async Function OneTimeDiscountsReport(sql As String) As Task(Of IEnumerable(Of OneTimeDiscountsReportInfo))
        Dim res As IEnumerable(Of OneTimeDiscountsReportInfo)
        Try
            Dim queryString = "sql=" & Uri.EscapeDataString(sql)
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName(NameOf(OneTimeDiscountsReport)) & "?" & queryString)

            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        res = serializer.Deserialize(Of IEnumerable(Of OneTimeDiscountsReportInfo))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(OneTimeDiscountsReport))
            ' As in every method here, the error log is labelled with the method's name via
            ' NameOf.
            res = New List(Of OneTimeDiscountsReportInfo)
        End Try

        Return res
    End Function


End Class
