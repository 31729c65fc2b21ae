' Holds read-only calls to the discount and Uber Eats endpoints. Each call follows the same path:
' it appends a route and query to BaseAddress, sends a GET through the shared HttpClient, and
' streams the JSON body through the shared serializer. It does not load the body into a string
' first. Any failure is caught, logged through ErrorLog, and replaced by a fallback value. So
' callers never see an exception, only an empty or sentinel result.
Imports System.Net.Http
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' When discountId is omitted, the query still carries discountId=0 rather than leaving the
    ''' parameter out.
    ''' </summary>
    Public Async Function DiscountAssignmentsList(Optional discountId As Integer = 0) As Task(Of IEnumerable(Of DiscountAssignment))
        Try
            Dim prms = $"discountId={discountId}"
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & $"discounts/DiscountAssignmentsList?{prms}")
            ' A non-success status throws here, so it ends up in the Catch with the other failures
            ' instead of being deserialized.
            response.EnsureSuccessStatusCode()
            ' The nested Using blocks dispose the JSON reader, the text reader and the stream in
            ' reverse order. They do this even though Return leaves from inside them.
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New IO.StreamReader(stream)
                    Using jreader = New Newtonsoft.Json.JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of DiscountAssignment))(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Both a failed call and a server that really has no assignments give back an empty
            ' list.
            Return New List(Of DiscountAssignment)()
        End Try
    End Function

    Public Async Function DiscountRequiredChoices(discountId As Integer) As Task(Of Integer)
        Try
            Dim prms = $"discountId={discountId}"
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & $"discounts/DiscountRequiredChoices?{prms}")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New IO.StreamReader(stream)
                    Using jreader = New Newtonsoft.Json.JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failure returns 0, which callers cannot tell apart from a server reply of 0.
            Return 0
        End Try
    End Function

    Public Async Function UberEatsGetOrderDetails(orderId As String) As Task(Of String)
        Try
            Dim prms As String = $"orderId={orderId}"
            ' The route segment under ubereats/ comes from GetAsyncMethodName rather than a fixed
            ' literal.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & $"ubereats/{GetAsyncMethodName()}?{prms}")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New IO.StreamReader(stream)
                    Using jreader = New Newtonsoft.Json.JsonTextReader(reader)
                        Return serializer.Deserialize(Of String)(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Errors come back as ordinary text starting with "error - ", so callers must check
            ' that prefix to tell a failure from order details.
            Return $"error - {ex.Message}"
        End Try
    End Function

    Public Async Function DiscountsListBackOffice() As Task(Of IEnumerable(Of Discount))
        Try
            ' This route sends no query parameters.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & $"discounts/DiscountsListBackOffice")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New IO.StreamReader(stream)
                    Using jreader = New Newtonsoft.Json.JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of Discount))(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of Discount)()
        End Try
    End Function

    Public Async Function DiscountsAllList(Optional orderAlphabetically As Boolean = False) As Task(Of IEnumerable(Of Discount))
        Try
            ' A Boolean turns into "True" or "False" in the query, so the default sends
            ' orderAlphabetically=False.
            Dim prms As String = $"orderAlphabetically={orderAlphabetically}"
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & $"discounts/DiscountsAllList?{prms}")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New IO.StreamReader(stream)
                    Using jreader = New Newtonsoft.Json.JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of Discount))(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of Discount)()
        End Try
    End Function


End Class
