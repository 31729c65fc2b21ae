' Wraps the server's timeclock endpoints as async calls on the partial Repository class. Each
' method builds a URL from BaseAddress and sends a request with the shared HttpClient: the two tip
' totals and ClockOut use GET with a query string, while ClockIn and SaveGratuityTimeClock POST a
' JSON body. Each then reads the response body as a single JSON scalar using the shared
' serializer. Any exception in these steps is logged under the method's name and turned into a
' default result. A returned 0 or False therefore means either a real value from the server or a
' failure.
Imports System.Net.Http
Imports System.Threading.Tasks
Imports Newtonsoft.Json
Imports SettingsHelpers
Partial Public Class Repository


    Public Async Function TipDeclarationOrdersTotal(userId As Integer) As Task(Of Double)
        Try
            Dim queryString As String = "userId=" & userId
            Dim response = Await HttpClient.GetAsync(Me.BaseAddress & "timeclock/TipDeclarationOrdersTotal?" & queryString)
            ' A non-success status throws HttpRequestException here, so the Catch below logs it
            ' and the method returns 0 instead of reading an error body.
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync
                Using reader As New System.IO.StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        ' The response body must be a bare JSON number. Returning inside the
                        ' nested Using blocks still disposes the JSON reader, the text reader and
                        ' the stream.
                        Return serializer.Deserialize(Of Double)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The second argument to WriteErrorLog is the method name, which identifies the
            ' failing call in the log.
            ErrorLog.WriteErrorLog(ex, "TipDeclarationOrdersTotal")
            Return 0
        End Try
    End Function

    Public Async Function TipDeclarationNonCashTipsReceived(userId As Integer) As Task(Of Double)
        Try
            Dim queryString As String = "userId=" & userId
            Dim response = Await HttpClient.GetAsync(Me.BaseAddress & "timeclock/TipDeclarationNonCashTipsReceived?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync
                Using reader As New System.IO.StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Double)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "TipDeclarationNonCashTipsReceived")
            Return 0
        End Try
    End Function

    Public Async Function ClockIn(userId As Integer, permissionMap As LormeTia.PermissionMapping) As Task(Of Integer)
        Try
            Dim Data As LormeTia.ClockInDTO
            ' The user id and permission map travel together in one DTO body instead of a query
            ' string.
            Data = New LormeTia.ClockInDTO With {.UserId = userId, .PermissionMap = permissionMap}
            ' JsonConvert uses its default settings here, while the response below is read with
            ' the shared serializer.
            Dim jsonString = JsonConvert.SerializeObject(Data)
            Dim httpContent = New StringContent(jsonString, System.Text.Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(Me.BaseAddress & "timeclock/ClockIn", httpContent)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync
                Using reader As New System.IO.StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ClockIn")
            Return 0
        End Try
    End Function

    Public Async Function ClockOut(userId As Integer, bankAmount As Double) As Task(Of Integer)
        Try
            Dim queryString As String = "userId=" & userId
            ' The invariant culture keeps the decimal point, so 12.5 becomes "12.5" even where the
            ' locale writes "12,5". Escaping protects characters such as the "+" in "1E+20", which
            ' a query string would otherwise read as a space.
            queryString &= "&bankAmount=" & Uri.EscapeDataString(bankAmount.ToString(System.Globalization.CultureInfo.InvariantCulture))
            Dim response = Await HttpClient.GetAsync(Me.BaseAddress & "timeclock/ClockOut?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync
                Using reader As New System.IO.StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        ' The server's reply must deserialize as an Integer. Any failure before
                        ' this point yields 0.
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ClockOut")
            Return 0
        End Try
    End Function

    Public Async Function SaveGratuityTimeClock(dto As LormeTia.DataServiceDTOs.SaveGratuityTimeClockDTO) As Task(Of Boolean)
        Try
            Dim jsonString = JsonConvert.SerializeObject(dto)
            Dim httpContent = New StringContent(jsonString, System.Text.Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(Me.BaseAddress & "timeclock/SaveGratuityTimeClock", httpContent)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync
                Using reader As New System.IO.StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SaveGratuityTimeClock")
            ' False covers both a server answer of false and any failed request or parse.
            Return False
        End Try
    End Function

End Class
