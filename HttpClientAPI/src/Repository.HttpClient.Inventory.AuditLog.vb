' Fetches inventory daily totals, audit logs and remaining quantities from an HTTP service under
' the inventory/ path, and posts audit entries to it. Each JSON response body is deserialized
' through the shared serializer field. Every URL is BaseAddress plus inventory/ plus the result of
' GetAsyncMethodName. The two date-range reads let a non-success status escape to the caller. The
' save and remaining-quantity calls catch any exception, write it to the error log and return a
' fallback value.
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.IO

Partial Public Class Repository


#Region "InventoryDailyTotals"

    Public Async Function GetInventoryDailyTotals(startDate As String, endDate As String) As _
        Task(Of IEnumerable(Of LormeTia.InventoryDailyTotal))


        ' The dates are put into the query exactly as passed: with startDate "a" and endDate "b"
        ' the query becomes startDate=a&endDate=b.
        Dim queryString As String = "startDate=" & startDate
        queryString = queryString & "&" & "endDate=" & endDate

        Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/" & GetAsyncMethodName() _
                & "?" & queryString)

        ' A non-2xx status throws HttpRequestException here, and since this method has no Try it
        ' reaches the caller.
        response.EnsureSuccessStatusCode()

        ' The body is streamed straight into the JSON reader instead of being read into a string
        ' first. The Using block disposes the JSON reader, stream reader and stream in reverse
        ' order.
        Using responseStream As Stream = Await response.Content.ReadAsStreamAsync(),
                     streamReader As New StreamReader(responseStream),
                     jsonReader As New JsonTextReader(streamReader)

            Return serializer.Deserialize(Of IEnumerable(Of LormeTia.InventoryDailyTotal))(jsonReader)
        End Using


    End Function

#End Region


#Region "InventoryAudits"

    Public Async Function GetInventoryAuditLog(startDate As String, endDate As String) As Task(Of IEnumerable(Of LormeTia.InventoryAuditLogInfo))


        Dim queryString As String = "startDate=" & startDate
        queryString = queryString & "&" & "endDate=" & endDate

        Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/" & GetAsyncMethodName() _
                & "?" & queryString)

        response.EnsureSuccessStatusCode()

        Using responseStream As Stream = Await response.Content.ReadAsStreamAsync(),
                     streamReader As New StreamReader(responseStream),
                     jsonReader As New JsonTextReader(streamReader)

            Return serializer.Deserialize(Of IEnumerable(Of LormeTia.InventoryAuditLogInfo))(jsonReader)
        End Using


    End Function

    Public Async Function SaveInventoryAuditLogInfo(inventoryAuditLogInfo As LormeTia.InventoryAuditLogInfo) As Task(Of Integer)

        Try

            ' The audit entry is sent as a UTF-8 JSON body, and the reply is read back as a single
            ' integer.
            Dim jsonString As String = JsonConvert.SerializeObject(inventoryAuditLogInfo)

            Dim content As New StringContent(jsonString, System.Text.Encoding.UTF8, "application/json")

            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "inventory/" & GetAsyncMethodName(), content)


            response.EnsureSuccessStatusCode()

            Using responseStream As Stream = Await response.Content.ReadAsStreamAsync(),
                         streamReader As New StreamReader(responseStream),
                         jsonReader As New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of Integer)(jsonReader)
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)

        End Try


        ' This is reached only after an exception has been logged. False widens to the Integer 0,
        ' so callers see 0 for a failed save.
        Return False

    End Function

    Public Async Function GetInventoryQuantityRemaining() As Task(Of List(Of LormeTia.IntegerDoubleValuePair))
        Try

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "inventory/" & GetAsyncMethodName())

            response.EnsureSuccessStatusCode()

            Using responseStream As IO.Stream = Await response.Content.ReadAsStreamAsync(),
                     streamReader As New IO.StreamReader(responseStream),
                     jsonReader As New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of List(Of LormeTia.IntegerDoubleValuePair))(jsonReader)
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)

        End Try

        ' On failure this returns an empty list rather than Nothing, so callers can enumerate the
        ' result without a null check.
        Return New List(Of LormeTia.IntegerDoubleValuePair)
    End Function

#End Region


End Class
