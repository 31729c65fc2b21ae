' Wraps remote endpoints as async calls on the shared HttpClient. Each call builds a URL from
' BaseAddress, sends either a GET or a JSON POST, checks the status, and streams the JSON reply
' through the class's serializer field. The four manager methods catch every exception, write it
' to ErrorLog and return False, so a False result can mean either that the server answered false
' or that the call failed. The unsent-orders query has no handler, so its HTTP, network and
' parsing errors reach the caller.
Imports System.IO
Imports LormeTia
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Threading.Tasks
Imports SettingsHelpers

Partial Public Class Repository

#Region "Seven Shifts"
    ''' <summary>
    ''' Dates are sent in the invariant sortable "s" pattern (year-month-dayThour:minute:second,
    ''' with no offset) and then escaped, so the colons travel as %3A. Any Kind or time zone carried
    ''' by the values is dropped. The path segment comes from GetAsyncMethodName rather than a
    ''' literal.
    ''' </summary>
    Public Async Function SevenShiftsUnsentOrders(startDate As date, endDate As Date, maxCount As Integer) As Task(Of IEnumerable(Of Integer))
        Dim parameters As String = "startDate=" & Uri.EscapeDataString(startDate.ToString("s", System.Globalization.CultureInfo.InvariantCulture))
        parameters &= "&endDate=" & Uri.EscapeDataString(endDate.ToString("s", System.Globalization.CultureInfo.InvariantCulture))
        parameters &= "&maxCount=" & maxCount
        Dim res = Await HttpClient.GetAsync(BaseAddress & "sevenshifts/" & GetAsyncMethodName() & "?" & parameters).ConfigureAwait(False)
        res.EnsureSuccessStatusCode()
        ' Reading straight from the response stream avoids holding the whole body as a string. The
        ' stream, the StreamReader and the JsonTextReader are all disposed when Return leaves the
        ' Using blocks.
        Using stream = Await res.Content.ReadAsStreamAsync().ConfigureAwait(False)
            Using sr As New StreamReader(stream)
                Using reader As New JsonTextReader(sr)
                    Return serializer.Deserialize(Of IEnumerable(Of Integer))(reader)
                End Using
            End Using
        End Using
    End Function

#End Region


#Region "Generic"
    Public Async Function ClearMenuItemCounters() As Task(Of Boolean)
        Try
            Dim res = Await HttpClient.GetAsync(BaseAddress & "manager/ClearMenuItemCounters").ConfigureAwait(False)
            ' A non-2xx status throws here, so the Catch logs it and the caller sees False, the
            ' same as a server reply of false.
            res.EnsureSuccessStatusCode()
            Using stream = Await res.Content.ReadAsStreamAsync().ConfigureAwait(False)
                Using sr As New StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function SendEmailEndOfDayReports(dto As EmailEndOfDayReportDTO) As Task(Of Boolean)
        Try
            ' The DTO is serialized with JsonConvert's default settings, not with the serializer
            ' field that reads the reply, so any settings on that field do not shape the request
            ' body.
            Dim asJson = JsonConvert.SerializeObject(dto)
            Dim data = New StringContent(asJson, System.Text.Encoding.UTF8, "application/json")
            Dim res = Await HttpClient.PostAsync(BaseAddress & "manager/SendEmailEndOfDayReports", data).ConfigureAwait(False)
            res.EnsureSuccessStatusCode()
            Using stream = Await res.Content.ReadAsStreamAsync().ConfigureAwait(False)
                Using sr As New StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function UpdateNotes(endOfDay As EndOfDayInfo) As Task(Of Boolean)
        Try
            Dim asJson = JsonConvert.SerializeObject(endOfDay)
            Dim data = New StringContent(asJson, System.Text.Encoding.UTF8, "application/json")
            Dim res = Await HttpClient.PostAsync(BaseAddress & "manager/updatenotes", data).ConfigureAwait(False)
            res.EnsureSuccessStatusCode()
            Using stream = Await res.Content.ReadAsStreamAsync().ConfigureAwait(False)
                Using sr As New StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function EndShiftUpdateDeposits(userId As Integer, isDriver As Boolean) As Task(Of Boolean)
        Try
            ' Values are concatenated without escaping. VB converts the Boolean to "True" or
            ' "False", so user 42 as a driver sends "userId=42&isDriver=True".
            Dim parameters As String = "userId=" & userId
            parameters &= "&isDriver=" & isDriver
            Dim res = Await HttpClient.GetAsync(BaseAddress & "manager/EndShiftUpdateDeposits?" & parameters).ConfigureAwait(False)
            res.EnsureSuccessStatusCode()
            Using stream = Await res.Content.ReadAsStreamAsync().ConfigureAwait(False)
                Using sr As New StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

#End Region
End Class
