' Wraps four users endpoints: two GET calls read the user list and the business week start day,
' and two POST calls send a timesheet or schedule request as JSON. Each method builds its route
' from BaseAddress, the "users/" segment and GetAsyncMethodName applied to its own name, then
' streams the response body into the shared serializer field. None rethrows: every exception,
' including a non-success status, is logged and replaced by an empty or default value, so callers
' cannot tell a failure from an empty result.
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports LormeTia
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

Partial Public Class Repository

    ''' <summary>
    ''' Returns list of user objects
    ''' </summary>
    ''' <param name="includeDisabled"></param>
    ''' <returns></returns>
    Public Async Function UsersListAll(ByVal includeDisabled As Boolean) As Task(Of IEnumerable(Of User))
        Try
            'users/UsersListAll(bool includeDisabled)
            Dim queryString As String = "includeDisabled=" & includeDisabled

            ' No separator is inserted after BaseAddress, so it must already end with one for the
            ' route to join correctly.
            Dim response = Await Me.HttpClient.GetAsync(Me.BaseAddress & "users/" & GetAsyncMethodName(NameOf(UsersListAll)) & "?" & queryString)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync(), sr = New IO.StreamReader(stream), reader = New JsonTextReader(sr)
                Return serializer.Deserialize(Of IEnumerable(Of User))(reader)
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(UsersListAll), "C:\Users\builduser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 322)
            ' Returns an empty list rather than Nothing, so callers can enumerate the result
            ' without a null check.
            Return New List(Of User)
        End Try
    End Function

    ''' <summary>
    ''' Returns business week start day
    ''' </summary>
    ''' <returns></returns>
    Public Async Function StrBusinessWeekStartDay() As Task(Of String)
        Try
            'users/StrBusinessWeekStartDay()
            Dim response = Await Me.HttpClient.GetAsync(Me.BaseAddress & "users/" & GetAsyncMethodName(NameOf(StrBusinessWeekStartDay)))
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync(), sr = New IO.StreamReader(stream), reader = New JsonTextReader(sr)
                Return serializer.Deserialize(Of String)(reader)
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(StrBusinessWeekStartDay), "C:\Users\builduser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 341)
            ' Failure yields an empty string, not Nothing, which a caller cannot distinguish from
            ' an empty value sent by the server.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Posts a timesheet request and returns timesheet entries
    ''' </summary>
    ''' <param name="dto"></param>
    Public Async Function TimeSheet(ByVal dto As TimeSheetDTO) As Task(Of IEnumerable(Of TimeSheet))
        Try
            'users/TimeSheet(TimeSheetDTO dto)
            Dim ser = JsonConvert.SerializeObject(dto)
            Dim ct = New StringContent(ser, Encoding.UTF8, "application/json")
            Dim response = Await Me.HttpClient.PostAsync(Me.BaseAddress & "users/" & GetAsyncMethodName(NameOf(TimeSheet)), ct)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync(), sr = New IO.StreamReader(stream), reader = New JsonTextReader(sr)
                Return serializer.Deserialize(Of IEnumerable(Of TimeSheet))(reader)
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(TimeSheet), "C:\Users\builduser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 362)
            Return New List(Of TimeSheet)
        End Try
    End Function

    ''' <summary>
    ''' Returns a schedule info object
    ''' </summary>
    ''' <param name="dto"></param>
    ''' <returns></returns>
    Public Async Function Schedule(ByVal dto As ScheduleDTO) As Task(Of ScheduleInfo)
        Try
            'users/Schedule(ScheduleDTO dto)
            Dim ser = JsonConvert.SerializeObject(dto)
            Dim ct = New StringContent(ser, Encoding.UTF8, "application/json")
            Dim response = Await Me.HttpClient.PostAsync(Me.BaseAddress & "users/" & GetAsyncMethodName(NameOf(Schedule)), ct)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync(), sr = New IO.StreamReader(stream), reader = New JsonTextReader(sr)
                Return serializer.Deserialize(Of ScheduleInfo)(reader)
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(Schedule), "C:\Users\builduser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 383)
            ' A default-constructed ScheduleInfo is returned on failure, so its fields hold
            ' whatever its constructor sets.
            Return New ScheduleInfo
        End Try
    End Function

End Class
