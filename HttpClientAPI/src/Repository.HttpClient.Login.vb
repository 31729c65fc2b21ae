' Handles login against the web API. One call posts the credentials for a chosen login method as
' JSON and reads back a login status; the other fetches the login button list. Both stream the
' response body into the Repository's shared serializer and log any exception. A failed login
' yields Nothing, while a failed button fetch yields an empty list.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports System.Text
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' Optional parameters default to 0, empty strings or False, so a caller fills in only the
    ''' fields its loginMethod needs, yet every field is still serialized and sent.
    ''' </summary>
    Public Async Function UserLogin(loginMethod As Enums.LoginMethod, Optional loginId As Integer = 0, Optional userName As String = "", Optional password As String = "",
                                     Optional userId As Integer = 0, Optional cardSwipe As String = "", Optional iButtonSn As String = "", Optional debugLogEnabled As Boolean = False) As Task(Of UserLoginStatus)

        Try

            Dim _json As String = JsonConvert.SerializeObject(New UserLoginDTO() With {
                .LoginMethod = loginMethod,
                .LoginId = loginId,
                .UserName = userName,
                .Password = password,
                .UserId = userId,
                .CardSwipe = cardSwipe,
                .IButtonSn = iButtonSn,
                .DebugLogEnabled = debugLogEnabled
            })

            Dim content As StringContent = New StringContent(_json, Encoding.UTF8, "application/json")

            Dim url As String = Me.BaseAddress & "login/userlogin"
            Dim response As HttpResponseMessage = Await Me.HttpClient.PostAsync(url, content)

            ' A login answered with a non-success status throws here and ends in the Catch, which
            ' returns Nothing rather than a status object.
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(stream)
                    Using json As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of UserLoginStatus)(json)
                    End Using

                End Using
            End Using

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            Return Nothing

        End Try

    End Function

    Public Async Function LoginButtons() As Task(Of IEnumerable(Of uiLoginButton))

        Try
            Dim url As String = Me.baseAddress & "login/LoginButtons"
            Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(url)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(stream)
                    Using json As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of uiLoginButton))(json)
                    End Using

                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list lets callers enumerate the result after a failure without a null
            ' check.
            Return New List(Of uiLoginButton)
        End Try

    End Function

End Class
