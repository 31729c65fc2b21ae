' Holds the state that every request method of Repository shares: the base URL, one HttpClient and
' one JsonSerializer, all created in the constructor.
Imports LormeTia
Imports Newtonsoft.Json
Imports PosExtensions
Imports SettingsHelpers
Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports System.Threading

Partial Public Class Repository

    Public Shared Function GetAsyncMethodName(<CallerMemberName>
                                              Optional name As String = Nothing) As String

        ' When the caller omits the argument, the calling member's name is filled in
        ' automatically.
        Return name

    End Function

    Property BaseAddress As String = ""
    Property HttpClient As HttpClient

    Private serializer As JsonSerializer

    Public Sub New(baseAddress As String)

        Try

            Me.BaseAddress = baseAddress
            HttpClient = New HttpClient()
            ' Raising the buffer limit to the largest Int32 value keeps large JSON replies from
            ' being refused.
            HttpClient.MaxResponseContentBufferSize = Integer.MaxValue

            Dim InfiniteTimeoutSetting = PosExtensions.Utilities.MiscUtilities.GetHttpClientInfiniteTimeout()
            Dim inDebugMode = Debugger.IsAttached
            ' When the infinite-timeout setting is on, requests never time out. Otherwise each
            ' request gets 25 seconds.
            If (inDebugMode And False) = True OrElse InfiniteTimeoutSetting Then
                HttpClient.Timeout = Timeout.InfiniteTimeSpan
            Else
                Dim defaultSeconds As Double = 25
                HttpClient.Timeout = TimeSpan.FromSeconds(defaultSeconds)
            End If
            ' The serializer must exist before any fetch method runs, because every method
            ' deserializes through it.
            serializer = New JsonSerializer()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

End Class
