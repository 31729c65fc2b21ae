' Wraps four GET calls to the service's quickbooks endpoints, each URL built from BaseAddress, the
' route name returned by GetAsyncMethodName and an optional query string. Every method takes the
' same path: send the request, throw on a non-success status, then deserialize the streamed JSON
' with the shared serializer. A failure at any step is logged under the method's name and replaced
' by a fixed fallback value, so none of these calls lets an exception reach its caller.
Imports Newtonsoft.Json
Imports LormeTia
Imports System.IO
Imports System.Net.Http
Imports SettingsHelpers

Partial Public Class Repository

#Region " QuickBooks "

    Public Async Function QbMostRecentUpdateBusinessDay() As Task(Of Date)
        Try
            ' The route segment comes from GetAsyncMethodName, not a literal, so this URL follows
            ' whatever name that helper returns.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName("QbMostRecentUpdateBusinessDay"))
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Date)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex, "QbMostRecentUpdateBusinessDay")
            ' On failure this returns the date the service itself gives when no sync has run, so a
            ' failed call reads as no recent sync.
            Return New Date(2025, 1, 1)
        End Try
    End Function

    Public Async Function QbGetWelsanexTaxNameValue(taxGroupId As Integer) As Task(Of String)
        Try
            Dim strQuery As String = "taxGroupId=" & taxGroupId

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName("QbGetWelsanexTaxNameValue") _
                & "?" & strQuery)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of String)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "QbGetWelsanexTaxNameValue")
            ' The error path yields "T" rather than Nothing, so a failed lookup still gives the
            ' caller a usable string.
            Return "T"
        End Try
    End Function

    Public Async Function QbFillTimeSheet(dtBusinessDay As Date) As Task(Of IEnumerable(Of QbTimeSheet))
        Try
            ' Concatenating a Date uses Visual Basic's conversion under the current culture, which
            ' drops the time part at midnight, so the query text depends on the machine's regional
            ' settings.
            Dim strQuery As String = "dtBusinessDay=" & dtBusinessDay

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName("QbFillTimeSheet") _
                 & "?" & strQuery)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of QbTimeSheet))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "QbFillTimeSheet")
            ' A failed call returns an empty list, so callers can iterate without a null check,
            ' but they can't tell a failure from an empty reply.
            Return New List(Of QbTimeSheet)
        End Try
    End Function


    Public Async Function QbUpdateLogList(recordCount As Integer, statusCode As Integer) As Task(Of IEnumerable(Of QBUpdateLog))
        Try
            ' Neither value is checked here, so zero or negative numbers go to the service
            ' unchanged.
            Dim strQuery As String = "recordCount=" & recordCount
            strQuery &= "&statusCode=" & statusCode

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "quickbooks/" & GetAsyncMethodName("QbUpdateLogList") _
                    & "?" & strQuery)
            response.EnsureSuccessStatusCode()
            ' Reading through a JsonTextReader over the stream deserializes the body without first
            ' buffering it into a string, and the nested Using blocks dispose the reader, the
            ' StreamReader and the stream in that order.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of QBUpdateLog))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "QbUpdateLogList")
            Return New List(Of QBUpdateLog)
        End Try
    End Function

#End Region

End Class
