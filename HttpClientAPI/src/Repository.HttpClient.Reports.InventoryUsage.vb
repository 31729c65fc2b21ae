' Retrieves inventory item and usage reports from the web service's reports endpoints, sending a
' caller-built sql string as the only query value. Each function escapes the sql and requests
' BaseAddress plus reports/ plus the segment from GetAsyncMethodName, called without an argument.
' It then checks the status and deserializes the JSON body with the shared serializer from inside
' nested Using blocks. A failure at any step is logged and replaced with an empty list of the
' report's row type.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers


Partial Public Class Repository

#Region "Inventory Reports"

#Region "Inventory Items Summary Report"
    ''' <summary>
    ''' GetAsyncMethodName gets no argument here, so the endpoint segment depends wholly on how that
    ''' method resolves a name without one.
    ''' </summary>
    Public Async Function InventoryItemsSummaryReport(ByVal sql As String) As Task(Of IEnumerable(Of LormeTia.InventoryItemsSummaryReportInfo))

        Try

            ' Escaping happens inside the Try, so a null sql raises ArgumentNullException, which
            ' is logged and turned into an empty list.
            Dim request As String = "sql=" & Uri.EscapeDataString(sql)

            ' No ConfigureAwait is applied, so the continuation resumes on the caller's captured
            ' context when there is one.
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName() & "?" & request)
            ' A non-success status throws and is reported as an empty list, which cannot be told
            ' apart from a report with no rows.
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using jsonReader As New JsonTextReader(sr)
                        ' Returning from inside the Usings works because Deserialize reads the
                        ' whole stream first; the JSON reader, stream reader and stream are then
                        ' disposed, innermost first.
                        Return serializer.Deserialize(Of IEnumerable(Of LormeTia.InventoryItemsSummaryReportInfo))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The empty list spares callers a null check after a failure, though a literal JSON
            ' null reply still comes back as Nothing from the Return above.
            Return New List(Of LormeTia.InventoryItemsSummaryReportInfo)
        End Try


    End Function
#End Region

#Region "Inventory Usage Summary Report"
    ''' <summary>
    ''' This follows the same flow as the items summary but deserializes usage summary rows.
    ''' </summary>
    Public Async Function InventoryUsageSummaryReport(ByVal sql As String) As Task(Of IEnumerable(Of LormeTia.InventoryUsageSummaryReportInfo))

        Try
            Dim request As String = "sql=" & Uri.EscapeDataString(sql)

            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName() & "?" & request)
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using jsonReader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of LormeTia.InventoryUsageSummaryReportInfo))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of LormeTia.InventoryUsageSummaryReportInfo)
        End Try

    End Function
#End Region

#Region "Inventory Usage By Supplier Report"
    ''' <summary>
    ''' This is the supplier variant of the usage report, with an identical request, status check
    ''' and fallback.
    ''' </summary>
    Public Async Function InventoryUsageBySupplierReport(ByVal sql As String) As Task(Of IEnumerable(Of LormeTia.InventoryUsageBySupplierReportInfo))

        Try
            Dim request As String = "sql=" & Uri.EscapeDataString(sql)

            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName() & "?" & request)
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using jsonReader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of LormeTia.InventoryUsageBySupplierReportInfo))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of LormeTia.InventoryUsageBySupplierReportInfo)
        End Try

    End Function
#End Region

#Region "Inventory Usage By Category Report"
    ''' <summary>
    ''' In the category variant, any error deserializing this row type is caught and reported as an
    ''' empty list.
    ''' </summary>
    Public Async Function InventoryUsageByCategoryReport(ByVal sql As String) As Task(Of IEnumerable(Of LormeTia.InventoryUsageByCategoryReportInfo))

        Try
            Dim request As String = "sql=" & Uri.EscapeDataString(sql)

            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "reports/" & GetAsyncMethodName() & "?" & request)
            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using jsonReader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of LormeTia.InventoryUsageByCategoryReportInfo))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of LormeTia.InventoryUsageByCategoryReportInfo)
        End Try

    End Function
#End Region

#End Region


End Class
