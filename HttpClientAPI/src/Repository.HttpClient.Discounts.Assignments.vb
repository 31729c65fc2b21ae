' Wraps the discounts endpoints of a web API. Each method sends one request to BaseAddress plus a
' discounts path through the class's shared HttpClient, checks the status, and streams the JSON
' body through the shared serializer into its result type. The methods keep no state of their own
' and can be called in any order. Every error is caught, logged through ErrorLog and turned into a
' fallback value, which differs by method: 0, Nothing or an empty list.
Imports System.Runtime.CompilerServices
Imports LormeTia
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Text
Imports SettingsHelpers
Imports System.IO
Imports System.Globalization

Partial Public Class Repository


    ''' <summary>
    ''' Posts the assignment as UTF-8 JSON and reads back a single JSON integer, so a body of 42
    ''' gives 42.
    ''' </summary>
    Public Async Function SaveDiscountAssignment(discountAssignment As DiscountAssignment) As Task(Of Integer)
        Try
            Dim json As String = JsonConvert.SerializeObject(discountAssignment)
            Dim content As New StringContent(json, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "discounts/SaveDiscountAssignment", content)
            ' A non-success status throws here, so it lands in the Catch and is handled like any
            ' other failure.
            response.EnsureSuccessStatusCode
            ' The nested Using blocks dispose the JSON reader, the StreamReader and the stream
            ' even though Return leaves from inside them.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A 0 from here looks the same to the caller as a server reply of 0.
            Return 0
        End Try

    End Function

    Public Async Function GetDiscounts() As Task(Of IEnumerable(Of Discount))

        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "discounts/discounts")
            response.EnsureSuccessStatusCode
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of Discount))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure the caller gets Nothing, not an empty sequence as GetDiscountAssignments
            ' gives.
            Return Nothing
        End Try

    End Function


    Public Async Function GetDiscountAssignments() As Task(Of IEnumerable(Of DiscountAssignment))

        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "discounts/discountassignments")
            response.EnsureSuccessStatusCode
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of DiscountAssignment))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Failure gives an empty list, so callers can enumerate without a Nothing check, but
            ' they cannot tell it from a server that sent no assignments.
            Return New List(Of DiscountAssignment)
        End Try

    End Function


    Public Async Function VerifyOneTimeFixedDiscount(amount As Double) As Task(Of Discount)

        Try
            ' The Double becomes text with the invariant culture and is URL-escaped, so 12.5 is
            ' sent as "12.5" whatever the current decimal separator.
            Dim parameters As String = "amount=" & Uri.EscapeDataString(amount.ToString(CultureInfo.InvariantCulture))
            ' The path segment comes from GetAsyncMethodName given this method's name, and the
            ' escaped amount follows as the query string.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "discounts/" & GetAsyncMethodName("VerifyOneTimeFixedDiscount") & "?" & parameters)
            response.EnsureSuccessStatusCode
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Discount)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

End Class
