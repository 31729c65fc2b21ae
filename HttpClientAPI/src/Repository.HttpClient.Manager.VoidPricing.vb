' Wraps a handful of manager and menu web API calls for the Repository class. Each call sends an
' HTTP GET against BaseAddress and turns the JSON body into a typed result through the shared
' serializer. Every method follows the same path: it builds the query string, sends the request,
' rejects non-success status codes, then streams the body through a StreamReader and
' JsonTextReader. Any exception, whether from the network, the status check or parsing, is written
' to ErrorLog and replaced with a neutral value, False or an empty list. Callers therefore never
' see an exception, but they also cannot tell a failure from a genuinely empty answer.
Imports System.Collections.Generic
Imports System.IO
Imports Newtonsoft.Json
Imports LormeTia
Imports HttpClientAPI.WebAPIObjects
Imports Microsoft.VisualBasic
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports SettingsHelpers
Imports System.Threading.Tasks
Imports System.Security.Cryptography.X509Certificates
Partial Public Class Repository
    ''' <summary>
    ''' For orderId 42 and managerId 7 the request goes to
    ''' manager/VoidOrder?orderId=42&amp;managerId=7, and the body is read as a single JSON boolean.
    ''' </summary>
    Public Async Function VoidOrder(orderId As Integer, managerId As Integer) As Task(Of Boolean)
        Try
            Dim postData = "orderId=" & orderId
            postData &= "&managerId=" & managerId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "manager/" & "VoidOrder?" & postData)
            ' Throws on any non-2xx status, which sends control to the Catch block and yields
            ' False.
            response.EnsureSuccessStatusCode()
            ' Returning inside the Using blocks still disposes the reader, the stream reader and
            ' the stream before the task completes.
            Using strm = Await response.Content.ReadAsStreamAsync()
                Using s As StreamReader = New StreamReader(strm)
                    Using reader As JsonTextReader = New JsonTextReader(s)
                        Return serializer.Deserialize(Of System.Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            ' False here also covers transport and parse failures, not only an order that was not
            ' voided.
            Return False
        End Try
    End Function


    Public Async Function GetEventPricing() As Task(Of IEnumerable(Of EventPricing))
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "manager/" & "eventpricinglist")
            response.EnsureSuccessStatusCode()
            Using strm = Await response.Content.ReadAsStreamAsync()
                Using s As StreamReader = New StreamReader(strm)
                    Using reader As JsonTextReader = New JsonTextReader(s)
                        Return serializer.Deserialize(Of IEnumerable(Of EventPricing))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            ' An empty list rather than Nothing lets callers enumerate the result without a null
            ' check.
            Return New List(Of EventPricing)
        End Try
    End Function

    Public Async Function ManagerReportsList() As Task(Of IEnumerable(Of ManagerMiniReportInfo))
        Try
            ' The endpoint name comes from GetAsyncMethodName() instead of a literal, so the route
            ' follows whatever that helper returns for this call.
            Dim response = Await HttpClient.GetAsync(BaseAddress & "manager/" & GetAsyncMethodName())
            response.EnsureSuccessStatusCode()
            Using strm = Await response.Content.ReadAsStreamAsync()
                Using s As StreamReader = New StreamReader(strm)
                    Using Reader As JsonReader = New JsonTextReader(s)
                        Return serializer.Deserialize(Of IEnumerable(Of ManagerMiniReportInfo))(Reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return New List(Of ManagerMiniReportInfo)
        End Try
    End Function

    Public Async Function GetDrawerResetLogs(businessDayLogId As Integer) As Task(Of IEnumerable(Of DrawerResetLog))
        Try
            Dim postData = "businessDayLogId=" & businessDayLogId
            ' Uses the same naming as ManagerReportsList, with businessDayLogId appended as the
            ' only query parameter.
            Dim response = Await HttpClient.GetAsync(BaseAddress & "manager/" & GetAsyncMethodName() & "?" & postData)
            response.EnsureSuccessStatusCode()
            Using strm = Await response.Content.ReadAsStreamAsync()
                Using s As StreamReader = New StreamReader(strm)
                    Using reader As JsonTextReader = New JsonTextReader(s)
                        Return serializer.Deserialize(Of IEnumerable(Of DrawerResetLog))(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return New List(Of DrawerResetLog)
        End Try
    End Function

    Public Async Function WebRegularMenu(forceAlphabeticalSort As Boolean) As Task(Of IEnumerable(Of RegularMenu))
        Try
            ' Concatenating a Boolean gives its text form, so True produces
            ' forceAlphabeticalSort=True.
            Dim postData = "forceAlphabeticalSort=" & forceAlphabeticalSort
            ' Unlike the other calls, this one targets the menu/ route rather than manager/.
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & "WebRegularMenu?" & postData)
            response.EnsureSuccessStatusCode()
            Using strm = Await response.Content.ReadAsStreamAsync()
                Using s As StreamReader = New StreamReader(strm)
                    Using reader As JsonTextReader = New JsonTextReader(s)
                        Return serializer.Deserialize(Of IEnumerable(Of RegularMenu))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return New List(Of RegularMenu)
        End Try
    End Function

End Class
