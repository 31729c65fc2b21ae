' Every function here sends one GET to BaseAddress plus "users/" plus a route segment named after
' the function, and reads back a single JSON scalar (an Integer, or a Boolean in one case) through
' the class's shared serializer. The HttpClient, BaseAddress and serializer members belong to
' other parts of the partial class, and each call stands alone with no required order. Any
' exception, including a non-success status raised by EnsureSuccessStatusCode, a network failure
' or an unparsable body, is logged and replaced by a fallback value. Callers therefore cannot tell
' a failure from a real answer that equals the fallback.
Imports Newtonsoft.Json

Partial Public Class Repository

    Public Async Function FirstValidUserId() As Task(Of Integer)

        Try

            ' Only this route builds its segment through GetAsyncMethodName instead of NameOf
            ' alone, and it sends no query string. The inner Await yields the response and
            ' EnsureSuccessStatusCode throws on a non-2xx status, so the stream is read only from
            ' successful replies.
            Using stream As IO.Stream = Await (Await HttpClient.GetAsync(BaseAddress & "users/" & GetAsyncMethodName(NameOf(FirstValidUserId)))).EnsureSuccessStatusCode.Content.ReadAsStreamAsync,
                  reader As New IO.StreamReader(stream),
                  jsonReader As New JsonTextReader(reader)

                ' The body must be a bare JSON number: a body of 7 returns 7, and anything
                ' non-numeric throws into the Catch.
                Return serializer.Deserialize(Of Integer)(jsonReader)

            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(FirstValidUserId), "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 122)
            ' Zero is the failure value, so a server reply of 0 and a failed call look the same.
            Return 0
        End Try

    End Function

    Public Async Function UserCashDrawerAssignment(userId As Integer) As Task(Of Integer)

        Try

            ' An Integer concatenates to plain digits, so no escaping is needed: 42 gives the URL
            ' users/UserCashDrawerAssignment?userId=42.
            Dim queryString As String = "userId=" & userId

            Using stream As IO.Stream = Await (Await HttpClient.GetAsync(BaseAddress & "users/" & NameOf(UserCashDrawerAssignment) & "?" & queryString)).EnsureSuccessStatusCode.Content.ReadAsStreamAsync,
                  reader As New IO.StreamReader(stream),
                  jsonReader As New JsonTextReader(reader)

                Return serializer.Deserialize(Of Integer)(jsonReader)

            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(UserCashDrawerAssignment), "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 142)
            ' As with FirstValidUserId, zero stands in for any failure.
            Return 0
        End Try

    End Function

    Public Async Function UserTimeClockMandatory(userId As Integer) As Task(Of Boolean)

        Try

            Dim queryString As String = "userId=" & userId

            Using stream As IO.Stream = Await (Await HttpClient.GetAsync(BaseAddress & "users/" & NameOf(UserTimeClockMandatory) & "?" & queryString)).EnsureSuccessStatusCode.Content.ReadAsStreamAsync,
                  reader As New IO.StreamReader(stream),
                  jsonReader As New JsonTextReader(reader)

                ' The body must be a JSON true or false.
                Return serializer.Deserialize(Of Boolean)(jsonReader)

            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(UserTimeClockMandatory), "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 162)
            ' A failed call reads the same as "mandatory".
            Return True
        End Try

    End Function

    Public Async Function UserPermissionsCount(userId As Integer) As Task(Of Integer)

        Try

            ' The same query pattern as the drawer lookup, so the route becomes
            ' users/UserPermissionsCount?userId=42 for user 42.
            Dim queryString As String = "userId=" & userId

            Using stream As IO.Stream = Await (Await HttpClient.GetAsync(BaseAddress & "users/" & NameOf(UserPermissionsCount) & "?" & queryString)).EnsureSuccessStatusCode.Content.ReadAsStreamAsync,
                  reader As New IO.StreamReader(stream),
                  jsonReader As New JsonTextReader(reader)

                Return serializer.Deserialize(Of Integer)(jsonReader)

            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(UserPermissionsCount), "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 182)
            ' A failed call reports zero permissions.
            Return 0
        End Try

    End Function

    Public Async Function CurrentPermissionId(userId As Integer) As Task(Of Integer)

        Try

            Dim queryString As String = "userId=" & userId

            Using stream As IO.Stream = Await (Await HttpClient.GetAsync(BaseAddress & "users/" & NameOf(CurrentPermissionId) & "?" & queryString)).EnsureSuccessStatusCode.Content.ReadAsStreamAsync,
                  reader As New IO.StreamReader(stream),
                  jsonReader As New JsonTextReader(reader)

                ' The returned id is passed through unchanged, and zero appears only when the body
                ' itself is 0 or the call fails.
                Return serializer.Deserialize(Of Integer)(jsonReader)

            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(CurrentPermissionId), "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 202)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Counts the user's open orders (not void, archived or settled). A failure reads as 0.
    ''' </summary>
    Public Async Function UserOpenOrdersCount(userId As Integer) As Task(Of Integer)

        Try

            Dim queryString As String = "userId=" & userId

            ' The open, settled and other routes differ only in the segment taken from NameOf, so
            ' renaming a function changes its URL.
            Using stream As IO.Stream = Await (Await HttpClient.GetAsync(BaseAddress & "users/" & NameOf(UserOpenOrdersCount) & "?" & queryString)).EnsureSuccessStatusCode.Content.ReadAsStreamAsync,
                  reader As New IO.StreamReader(stream),
                  jsonReader As New JsonTextReader(reader)

                Return serializer.Deserialize(Of Integer)(jsonReader)

            End Using

        Catch ex As Exception
            ' This call and the settled-orders one use the two-argument logging call and omit the
            ' extra source arguments used above.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(UserOpenOrdersCount))
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Counts the user's settled orders that are not void or archived. A failure reads as 0.
    ''' </summary>
    Public Async Function UserSettledOrdersCount(userId As Integer) As Task(Of Integer)

        Try

            Dim queryString As String = "userId=" & userId

            Using stream As IO.Stream = Await (Await HttpClient.GetAsync(BaseAddress & "users/" & NameOf(UserSettledOrdersCount) & "?" & queryString)).EnsureSuccessStatusCode.Content.ReadAsStreamAsync,
                  reader As New IO.StreamReader(stream),
                  jsonReader As New JsonTextReader(reader)

                Return serializer.Deserialize(Of Integer)(jsonReader)

            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(UserSettledOrdersCount))
            ' Zero is returned on failure, as in every Integer lookup here.
            Return 0
        End Try

    End Function

End Class
