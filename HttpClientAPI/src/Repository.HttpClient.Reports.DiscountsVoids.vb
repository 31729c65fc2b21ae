' Fetches report lists from the service's "reports/" routes. Each method sends caller-supplied SQL
' text as an escaped query parameter and deserializes the JSON reply into rows of its own type. A
' Nothing SQL argument is first turned into an empty string, so the request still goes out
' carrying an empty "sql=" value. Any failure, from the request, the status check or
' deserialization, is logged under the method's name and answered with an empty list.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.IO

Partial Public Class Repository


    Public Async Function DiscountSummaryReport(sql As String) As Threading.Tasks.Task(Of IEnumerable(Of DiscountSummaryReportInfo))

        Try

            ' If(sql, String.Empty) keeps EscapeDataString from throwing on Nothing. The $ prefix
            ' has no holes, so the literal is plain "sql=".
            Dim args As String = $"sql=" & Uri.EscapeDataString(If(sql, String.Empty))

            ' The route segment comes from GetAsyncMethodName given the name as a string literal,
            ' so renaming the method alone does not change the path.
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & $"reports/{GetAsyncMethodName("DiscountSummaryReport")}?" & args)

            response.EnsureSuccessStatusCode()

            ' The stream is fetched before the Using and then handed to it, which still disposes
            ' it when the block ends.
            Dim stream As Stream = Await response.Content.ReadAsStreamAsync()

            Using stream
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)

                        ' Returning from inside the three nested Using blocks disposes the JSON
                        ' reader, the StreamReader and the stream, in that order.
                        Return serializer.Deserialize(Of IEnumerable(Of DiscountSummaryReportInfo))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DiscountSummaryReport")

            ' Failure returns an empty list, so callers see the same result as a query with no
            ' rows.
            Return New List(Of DiscountSummaryReportInfo)
        End Try

    End Function

    Public Async Function OrderItemDiscountsReport(sql As String) As Threading.Tasks.Task(Of IEnumerable(Of OrderItemDiscountsReportInfo))

        Try

            Dim args As String = $"sql=" & Uri.EscapeDataString(If(sql, String.Empty))

            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & $"reports/{GetAsyncMethodName("OrderItemDiscountsReport")}?" & args)

            response.EnsureSuccessStatusCode()

            Dim stream As Stream = Await response.Content.ReadAsStreamAsync()

            Using stream
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)

                        Return serializer.Deserialize(Of IEnumerable(Of OrderItemDiscountsReportInfo))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "OrderItemDiscountsReport")

            Return New List(Of OrderItemDiscountsReportInfo)
        End Try

    End Function

    Public Async Function VoidsReport(sql As String) As Threading.Tasks.Task(Of IEnumerable(Of VoidsReportInfo))

        Try

            ' Same null-to-empty guard as above; an empty SQL value is still sent and left for the
            ' server to answer.
            Dim args As String = $"sql=" & Uri.EscapeDataString(If(sql, String.Empty))

            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & $"reports/{GetAsyncMethodName("VoidsReport")}?" & args)

            response.EnsureSuccessStatusCode()

            Dim stream As Stream = Await response.Content.ReadAsStreamAsync()

            Using stream
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)

                        Return serializer.Deserialize(Of IEnumerable(Of VoidsReportInfo))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "VoidsReport")

            Return New List(Of VoidsReportInfo)
        End Try

    End Function

    Public Async Function NonCashGratuitiesReport(sql As String) As Threading.Tasks.Task(Of IEnumerable(Of NonCashGratuitiesReportInfo))

        Try

            Dim args As String = $"sql=" & Uri.EscapeDataString(If(sql, String.Empty))

            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & $"reports/{GetAsyncMethodName("NonCashGratuitiesReport")}?" & args)

            response.EnsureSuccessStatusCode()

            Dim stream As Stream = Await response.Content.ReadAsStreamAsync()

            Using stream
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)

                        Return serializer.Deserialize(Of IEnumerable(Of NonCashGratuitiesReportInfo))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' The log label is a literal string, so it must be kept in step by hand if the method
            ' is renamed.
            ErrorLog.WriteErrorLog(ex, "NonCashGratuitiesReport")

            Return New List(Of NonCashGratuitiesReportInfo)
        End Try

    End Function

    Public Async Function EmployeeHoursReport(sql As String) As Threading.Tasks.Task(Of IEnumerable(Of EmployeeHoursReportInfo))

        Try

            Dim args As String = $"sql=" & Uri.EscapeDataString(If(sql, String.Empty))

            ' Last of the same pattern; only the route name and row type differ.
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & $"reports/{GetAsyncMethodName("EmployeeHoursReport")}?" & args)

            response.EnsureSuccessStatusCode()

            Dim stream As Stream = Await response.Content.ReadAsStreamAsync()

            Using stream
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)

                        Return serializer.Deserialize(Of IEnumerable(Of EmployeeHoursReportInfo))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "EmployeeHoursReport")

            Return New List(Of EmployeeHoursReportInfo)
        End Try

    End Function

End Class
