' Reads KDS settings, and the orders for one remote display, from the web API by streaming the
' JSON body through the Repository's shared serializer. The two calls differ on failure. The
' settings call logs the error and returns a default-constructed settings object. The orders call
' has no handler, so HTTP and parsing errors reach the caller.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Net.Http
Imports LormeTia

Imports Newtonsoft.Json

Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function GetKDSSettings() As Task(Of KDSSettings)

        Try
            Dim url As String = Me.baseAddress & "kds/getkdssettings"
            Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(url)
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync
                Using reader As StreamReader = New StreamReader(stream)
                    Using _json As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of KDSSettings)(_json)
                    End Using

                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers get an empty settings object instead of Nothing, so they need no null check,
            ' but they cannot tell a failure from real defaults.
            Return New KDSSettings
        End Try

    End Function

    Public Async Function GetKDSOrders(remoteDisplayId As Integer) As Task(Of IEnumerable(Of RemoteDisplayLog))

        Dim queryString As String = "remoteDisplayId=" & CStr(remoteDisplayId)
        Dim url As String = Me.baseAddress & "kds/getkdsorders?" & queryString
        Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(url)
        ' A non-success status throws HttpRequestException here, and with no Try in this method it
        ' propagates out through the returned task.
        response.EnsureSuccessStatusCode()

        Using stream As Stream = Await response.Content.ReadAsStreamAsync
            Using reader As StreamReader = New StreamReader(stream)
                Using _json As JsonTextReader = New JsonTextReader(reader)
                    Return serializer.Deserialize(Of IEnumerable(Of RemoteDisplayLog))(_json)
                End Using

            End Using
        End Using

    End Function

End Class
