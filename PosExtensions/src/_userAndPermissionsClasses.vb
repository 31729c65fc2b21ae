' Loads user records through the Entity Framework context and fills in display fields that are not
' stored: name formats, the cash drawer assignment and, for a single user, permission details. A
' separate raw SQL check decides whether a login number is taken by another enabled user. Every
' method catches its own exceptions, writes them to the error log and returns a fallback value
' instead of throwing.
Imports LormeTia
Imports System.Data.Entity

Partial Public Class _userAndPermissionsClasses

    ''' <summary>
    ''' Returns Nothing both when no user has this id and when any step fails, so callers cannot
    ''' tell the two cases apart.
    ''' </summary>
    Public Shared Async Function UserById(userId As Integer) As Task(Of User)
        Try
            Using db As New AppDBContext
                Dim userToReturn As User = (Await db.Users.Where(Function(x) x.UserId = userId).FirstOrDefaultAsync)
                If userToReturn IsNot Nothing Then
                    With userToReturn
                        .FullNameFirstLast = .FirstName & " " & .LastName
                        .FullNameLastFirst = .LastName & " " & .FirstName
                        ' Keeps only the first letter of the last name, so "Ann" and "Lee" give
                        ' "Ann L".
                        .NameFirstLastInitial = .FirstName & " " & Microsoft.VisualBasic.Strings.Left(.LastName, 1)
                        ' These three lookups are awaited one after another while the context is
                        ' still open.
                        .CashDrawerAssignment = Await GetCurrentUserCashDrawerAssignment(.UserId)
                        .CurrentPermissionId = Await CurrentUserPermissionId(userId)
                        .PermissionCount = Await UserPermissionsCount(userId)
                    End With
                End If

                Return userToReturn
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "UserById", "C:\Users\Developer\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Users\_userAndPermissionsClasses.vb", 228)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Without an ordering, "first" is whichever id the database returns first. An empty table
    ''' gives 0, the default Integer, which matches the error fallback.
    ''' </summary>
    Public Shared Async Function FirstValidUserId() As Task(Of Integer)
        Try
            Using db As New AppDBContext
                Return Await db.Users.Select(Function(x) x.UserId).FirstOrDefaultAsync
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "FirstValidUserId", "C:\Users\Developer\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Users\_userAndPermissionsClasses.vb", 239)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' True when an enabled user other than userId holds loginId, so a user saving their own record
    ''' does not clash with themselves.
    ''' </summary>
    Public Shared Async Function LoginIdInUse(userId As Integer, loginId As Integer) As Task(Of Boolean)
        Try
            Dim cmdString As String = "Select UserId From Users Where (Disable = 0) And (UserId <> @userId) And (LoginID = @loginId)"
            Using conn As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                conn.Open()
                Using cmd As New SqlClient.SqlCommand(cmdString, conn)
                    cmd.Parameters.AddWithValue("@userId", userId)
                    cmd.Parameters.AddWithValue("@loginId", loginId)
                    Using rdr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync()
                        ' Only whether any row exists matters, and it is read before the reader
                        ' and connection are closed.
                        Dim hasRows As Boolean = rdr.HasRows
                        cmd.Dispose()
                        rdr.Close()
                        conn.Close()
                        conn.Dispose()
                        Return hasRows
                    End Using
                End Using
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "LoginIdInUse", "C:\Users\Developer\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Users\_userAndPermissionsClasses.vb", 259)
            ' An error reports the login as in use, so a login number is never handed out twice.
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Sorted by last name; disabled users are left out unless includeDisabled is True. On failure
    ''' the result is Nothing, not an empty list.
    ''' </summary>
    Public Shared Async Function UsersListAll(includeDisabled As Boolean) As Task(Of IEnumerable(Of User))
        Try
            Dim userList As List(Of User)

            Using db As New AppDBContext
                If includeDisabled Then
                    userList = New List(Of User)(Await db.Users.OrderBy(Function(x) x.LastName).ToListAsync)
                Else
                    userList = New List(Of User)(Await db.Users.Where(Function(x) x.Disable = False).OrderBy(Function(x) x.LastName).ToListAsync)
                End If

                For Each userItem In userList
                    userItem.FullNameFirstLast = userItem.FirstName & " " & userItem.LastName
                    userItem.FullNameLastFirst = userItem.LastName & " " & userItem.FirstName
                    userItem.NameFirstLastInitial = userItem.FirstName & " " & Microsoft.VisualBasic.Strings.Left(userItem.LastName, 1)
                    ' A missing, empty or whitespace-only serial becomes placeholder text, so
                    ' lists show something readable.
                    If Microsoft.VisualBasic.Strings.Len(Microsoft.VisualBasic.Strings.Trim(userItem.iButtonSN)) = 0 Then userItem.iButtonSN = "iBUTTON NOT ASSIGNED"
                    ' Runs one awaited drawer lookup per user, in sequence, so time grows with the
                    ' number of users.
                    userItem.CashDrawerAssignment = Await GetCurrentUserCashDrawerAssignment(userItem.UserId)
                Next

                Return userList
            End Using

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "UsersListAll", "C:\Users\Developer\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Users\_userAndPermissionsClasses.vb", 287)
            Return Nothing
        End Try

    End Function


End Class
