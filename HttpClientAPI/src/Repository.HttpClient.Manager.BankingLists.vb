' Wraps the manager banking endpoints of a web service as async calls on the partial Repository
' class. Each method appends a route, and sometimes a query string, to BaseAddress and sends a GET
' with the shared HttpClient. It then streams the JSON body through the shared serializer. Any
' exception is logged through WriteErrorLog under the method's name and replaced by a fallback
' instead of being rethrown: an empty list for list methods, or the text "error" for the report. A
' caller therefore cannot tell a failed list call from an empty one.
Imports LormeTia
Imports SettingsHelpers
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json


Partial Public Class Repository

#Region "Manager"


    ''' <summary>
    ''' Query values are joined as given, with no URL encoding, so callers must pass text that is
    ''' already valid in a query. Booleans render through the &amp; operator as True or False. For
    ''' example, reportId 5 and vatTax True yield "reportId=5&amp;...&amp;vatTax=True".
    ''' </summary>
    Public Async Function GetMiniReportText(reportId As Integer, startDate As String, endDate As String, businessDateStartTime As String, vatTax As Boolean, managerReport As Boolean, Optional includeHeaderText As Boolean = True) As Task(Of String)
        Dim values As String
        Try
            Dim parameterString = "reportId=" & reportId
            parameterString += "&startDate=" & startDate
            parameterString += "&endDate=" & endDate
            parameterString += "&businessDateStartTime=" & businessDateStartTime
            parameterString += "&vatTax=" & vatTax
            parameterString += "&managerReport=" & managerReport
            parameterString += "&includeHeaderText=" & includeHeaderText
             ' BaseAddress is joined directly to the route with no separator, so it must already
             ' end where "manager/" can follow.
             Dim url = Me.BaseAddress + ("manager/GetMiniReportText" + "?" + parameterString)
            Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(url)
            ' A non-success status throws here, which sends HTTP failures into the same catch
            ' branch as network and parsing errors.
            response.EnsureSuccessStatusCode()
            ' Reading the body as a stream lets the serializer parse it without first buffering it
            ' into a string. The nested Using blocks dispose the JSON reader, text reader and
            ' stream in reverse order.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        ' The response body must be a single JSON string value, such as "\"...\"",
                        ' not raw text. A JSON null yields Nothing.
                        values = Me.serializer.Deserialize(Of String)(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex, "GetMiniReportText")
            ' This sentinel is the only failure signal callers receive, and a real report whose
            ' text is "error" looks the same.
            values = "error"
        End Try
        Return values
    End Function  'GetMiniReportText


    Public Async Function CashDropsList() As Task(Of IEnumerable(Of CashDropInfo))
        Dim values As IEnumerable(Of CashDropInfo)
        Try
            Dim url = Me.BaseAddress + ("manager/CashDropsList")
            Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(url)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        ' A JSON null body deserializes to Nothing rather than an empty list, so
                        ' callers may still need a null check on success.
                        values = Me.serializer.Deserialize(Of IEnumerable(Of CashDropInfo))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex, "CashDropsList")
            ' Returning an empty list on failure means callers can enumerate the result without
            ' handling exceptions.
            values = New List(Of CashDropInfo)
        End Try
        Return values
    End Function  'CashDropsList


    Public Async Function EmployeeBankingList(serverPermissionId As Integer, driverPermissionId As Integer, vatTax As Boolean, _
                                               maximumDepositAmountText As String) As Task(Of IEnumerable(Of EmployeeBankingInfo))
        Dim values As IEnumerable(Of EmployeeBankingInfo)
        Try
            Dim parameterString = "serverPermissionId=" & serverPermissionId
            parameterString += "&driverPermissionId=" & driverPermissionId
            parameterString += "&vatTax=" & vatTax
            ' The amount is sent as caller-formatted text, so any currency symbol or separator
            ' reaches the server unchanged and unencoded.
            parameterString += "&maximumDepositAmountText=" & maximumDepositAmountText
            Dim url = Me.BaseAddress + ("manager/EmployeeBankingList" + "?" + parameterString)
             Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(url)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        values = Me.serializer.Deserialize(Of IEnumerable(Of EmployeeBankingInfo))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex, "EmployeeBankingList")
            values = New List(Of EmployeeBankingInfo)
        End Try
        Return values
    End Function  'EmployeeBankingList


    ''' <summary>
    ''' Follows the same fetch, deserialize and fallback pattern as CashDropsList, with no query
    ''' parameters.
    ''' </summary>
    Public Async Function DepositsList() As Task(Of IEnumerable(Of EmployeeBankDepositInfo))
        Dim values As IEnumerable(Of EmployeeBankDepositInfo)
        Try
            Dim url = Me.BaseAddress + ("manager/DepositsList")
            Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(url)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        values = Me.serializer.Deserialize(Of IEnumerable(Of EmployeeBankDepositInfo))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex, "DepositsList")
            values = New List(Of EmployeeBankDepositInfo)
        End Try
        Return values
    End Function  'DepositsList


    ''' <summary>
    ''' Same pattern again. A failure is logged under "EndShiftLogsList" and returns an empty list.
    ''' </summary>
    Public Async Function EndShiftLogsList() As Task(Of IEnumerable(Of EndShiftLogInfo))
        Dim values As IEnumerable(Of EndShiftLogInfo)
        Try
            Dim url = Me.BaseAddress + ("manager/EndShiftLogsList")
            Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(url)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As New StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        values = Me.serializer.Deserialize(Of IEnumerable(Of EndShiftLogInfo))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex, "EndShiftLogsList")
            values = New List(Of EndShiftLogInfo)
        End Try
        Return values
    End Function  'EndShiftLogsList

#End Region

End Class
