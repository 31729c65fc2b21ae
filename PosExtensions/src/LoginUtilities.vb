' Reads the login-button list through an Entity Framework context and checks a user's credentials
' against the Users table with a direct SQL query. UserLogin builds the WHERE clause from the
' chosen login method and binds string inputs as parameters. It then reads the matching row and
' maps its Disable flag and stored password onto a UserLoginStatus. Both functions log any
' exception through ErrorLog and return Nothing, so callers must handle Nothing as well as the
' status values.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports PosExtensions.Common
Imports LormeTia
Imports SettingsHelpers
Imports SettingsHelpers.Misc

Public Class LoginUtilities

    ''Loads the login methods
    Public Shared Async Function LoginMethods() As Task(Of IEnumerable(Of uiLoginButton))
        Try
            Using appDb As New AppDBContext
                ' ToListAsync runs the query fully before the Using block disposes the context, so
                ' the returned list no longer needs the context.
                Return Await appDb.UiLoginButtons.ToListAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure the caller gets Nothing, not an empty list.
            Return Nothing
        End Try
    End Function


    ''Validate User
    Public Shared Async Function UserLogin(ByVal loginMethod As Enums.LoginMethod, Optional ByVal loginId As Integer = 0,
                               Optional ByVal userName As String = "", Optional ByVal password As String = "",
                               Optional ByVal userId As Integer = 0, Optional ByVal cardSwipe As String = "",
                               Optional ByVal iButtonSn As String = "", Optional ByVal debugLogEnabled As Boolean = False) As Task(Of UserLoginStatus)
        Try
            Dim selectCmd As String : selectCmd = String.Empty
            Dim ul As New UserLoginStatus
            Dim dbLoginPassword As String = String.Empty
            Dim accountDisabled As Boolean = False

            selectCmd = "Select Disable, LoginPassword, UserId From Users "
            ' Integer inputs are placed straight into the text, e.g. loginId 42 gives "Select
            ' Disable, LoginPassword, UserId From Users Where LoginId = 42"; the three
            ' string-based methods use named parameters that are bound below.
            If loginMethod = Enums.LoginMethod.LoginId Then
                selectCmd += "Where LoginId = " & loginId.ToString
            ElseIf loginMethod = Enums.LoginMethod.UsernamePassword Then
                selectCmd += "Where UserName = @UserName"
            ElseIf loginMethod = Enums.LoginMethod.PosMakeMember Then
                selectCmd += "Where UserId = " & userId.ToString
            ElseIf loginMethod = Enums.LoginMethod.CardSwipe Then
                selectCmd += "Where CardTrackData = @CardTrackData"
            ElseIf loginMethod = Enums.LoginMethod.iButtonSN Then
                selectCmd += "Where iButtonSN = @iButtonSN"
            End If

            Using sqlCon As New SqlConnection(SettingsHelpers.ConnectionString.ConnString())
                sqlCon.Open()
                Dim sqlCmd As New SqlCommand(selectCmd, sqlCon)
                If loginMethod = Enums.LoginMethod.UsernamePassword Then
                    ' A Nothing username is sent as an empty string.
                    sqlCmd.Parameters.AddWithValue("@UserName", If(userName, String.Empty))
                ElseIf loginMethod = Enums.LoginMethod.CardSwipe Then
                    sqlCmd.Parameters.AddWithValue("@CardTrackData", cardSwipe.ToString)
                ElseIf loginMethod = Enums.LoginMethod.iButtonSN Then
                    sqlCmd.Parameters.AddWithValue("@iButtonSN", iButtonSn.ToString)
                End If
                Dim rsUserData As SqlDataReader = Await sqlCmd.ExecuteReaderAsync
                If rsUserData.HasRows Then
                    ' Each row read overwrites ul, so if several rows match, the last one read
                    ' decides the result.
                    Do While Await rsUserData.ReadAsync
                        accountDisabled = DbHelpers.BoolOrDefault(rsUserData.Item("Disable"), False)
                        dbLoginPassword = DbHelpers.StringOrDefault(rsUserData.Item("LoginPassword"), String.Empty)
                        With ul
                            .UserId = DbHelpers.IntOrDefault(rsUserData.Item("UserId"), 0)
                            ' For every method except username/password, a matching row is enough;
                            ' only the Disable flag is checked.
                            If Not loginMethod = Enums.LoginMethod.UsernamePassword Then
                                .UserStatus = If(accountDisabled, Enums.UserStatus.Disabled, Enums.UserStatus.Successful)
                            Else
                                If accountDisabled Then
                                    .UserStatus = Enums.UserStatus.Disabled
                                ElseIf Not dbLoginPassword = password Or dbLoginPassword.Length = 0 Then
                                    .UserStatus = Enums.UserStatus.InvalidPassword
                                Else
                                    .UserStatus = Enums.UserStatus.Successful
                                End If
                            End If
                        End With
                    Loop
                Else
                    ' With no matching row, UserId is 0 and the status names which credential was
                    ' not found.
                    With ul
                        .UserId = 0
                        Select Case loginMethod
                            Case Enums.LoginMethod.CardSwipe
                                .UserStatus = Enums.UserStatus.InvalidSwipeCard
                            Case Enums.LoginMethod.PosMakeMember
                                .UserStatus = Enums.UserStatus.InvalidUserId
                            Case Enums.LoginMethod.iButtonSN
                                .UserStatus = Enums.UserStatus.InvalidIbutton
                            Case Enums.LoginMethod.UsernamePassword
                                .UserStatus = Enums.UserStatus.InvalidUsername
                            Case Enums.LoginMethod.LoginId
                                .UserStatus = Enums.UserStatus.InvalidLoginId
                        End Select
                    End With
                End If
                ' The reader is not in a Using block, so it is closed here before returning; the
                ' connection's Using block would also dispose the connection.
                sqlCmd.Dispose() : rsUserData.Close() : sqlCon.Close() : sqlCon.Dispose()
                Return ul
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing marks an exception, as distinct from any failed-login status.
            Return Nothing
        End Try
    End Function


End Class
