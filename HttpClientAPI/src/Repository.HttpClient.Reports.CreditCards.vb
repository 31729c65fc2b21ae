' Runs three report queries against a remote HTTP service, each sending a SQL string and reading
' back a JSON array of report rows. The first method posts the SQL as a JSON string body. The
' other two send it URL-escaped in a "sql" query parameter of a GET. Each builds its address from
' BaseAddress, "reports/" and GetAsyncMethodName applied to its own name, deserializes the
' response with the shared serializer, and on any exception logs it and returns an empty list.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports SettingsHelpers
Imports Newtonsoft.Json

Partial Public Class Repository

    Public Async Function CreditCardTransactionsByOrderIDReport(sql As String) As Task(Of IEnumerable(Of CreditCardTransactionsByOrderIDReportInfo))
        Try
            ' Serializing a bare string yields a quoted, escaped JSON literal, so the body is a
            ' JSON string and not an object; for example, abc is sent as "abc".
            Dim json As String = JsonConvert.SerializeObject(sql)
            Dim content As StringContent = New StringContent(json, System.Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress + "reports/" + GetAsyncMethodName("CreditCardTransactionsByOrderIDReport"), content)
            ' A non-2xx status throws here, and the Catch turns it into an empty list, so callers
            ' cannot tell a failed call from a report with no rows.
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(sr)
                        ' Returning inside the nested Using blocks still disposes the reader, the
                        ' StreamReader and the stream, in that order.
                        Return serializer.Deserialize(Of IEnumerable(Of CreditCardTransactionsByOrderIDReportInfo))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of CreditCardTransactionsByOrderIDReportInfo)
        End Try
    End Function

    Public Async Function CreditCardVoidsByOrderIDReport(sql As String) As Task(Of IEnumerable(Of CreditCardVoidsByOrderIDReportInfo))
        Try
            ' Uri.EscapeDataString throws on Nothing, so a missing SQL string is sent as the empty
            ' value "sql=". Escaping keeps spaces, "&" and "=" inside the single parameter value;
            ' for example, "a b" becomes sql=a%20b.
            Dim body As String = "sql=" + Uri.EscapeDataString(If(sql, String.Empty))
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "reports/" + GetAsyncMethodName("CreditCardVoidsByOrderIDReport") + "?" + body)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of CreditCardVoidsByOrderIDReportInfo))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of CreditCardVoidsByOrderIDReportInfo)
        End Try
    End Function

    Public Async Function CreditCardTransactionsSummaryReport(sql As String) As Task(Of IEnumerable(Of CreditCardTransactionsSummaryReportInfo))
        Try
            Dim body As String = "sql=" + Uri.EscapeDataString(If(sql, String.Empty))
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress + "reports/" + GetAsyncMethodName("CreditCardTransactionsSummaryReport") + "?" + body)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of CreditCardTransactionsSummaryReportInfo))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Same fallback as the other reports: the error is logged rather than rethrown, and an
            ' empty list is returned.
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of CreditCardTransactionsSummaryReportInfo)
        End Try
    End Function

End Class
