' Wraps customer endpoints of a web API. Each method builds a URL from BaseAddress plus
' "customers/" and an action name, sends a GET through the shared HttpClient, and streams the JSON
' body through the shared serializer into its return type. Any failure, including a non-success
' status, is logged through ErrorLog and turned into a fallback value instead of being thrown to
' the caller.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Runtime.CompilerServices
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function UserFirstLastInitial(userId As Integer) As Task(Of String)
        Try

            ' With userId 42 the request goes to BaseAddress followed by
            ' "customers/UserFirstLastInitial?userId=42"; no slash is added here, so BaseAddress
            ' must already end with one.
            Dim url As String = BaseAddress & "customers/" & "UserFirstLastInitial"
            Dim parms As String = "userId=" & userId

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(url & "?" & parms)
                ' A non-2xx status throws here, so control jumps to the Catch below and no error
                ' body is parsed.
                response.EnsureSuccessStatusCode()

                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                    Using reader As New IO.StreamReader(stream)
                        Using json As New JsonTextReader(reader)
                            ' The body is read as a JSON string value, so the server's reply must
                            ' be a quoted JSON string for this to succeed.
                            Return serializer.Deserialize(Of String)(json)
                        End Using
                    End Using
                End Using

            End Using

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            ' On any failure callers get the literal text "error" in place of a name.
            Return "error"
        End Try
    End Function

    Public Async Function GetEmails() As Task(Of IEnumerable(Of CustomerNameEmailInfo))

        Try

            Dim url As String = BaseAddress & "customers/" & "GetEmails"

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(url)
                response.EnsureSuccessStatusCode()

                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                    Using reader As New IO.StreamReader(stream)
                        Using json As New JsonTextReader(reader)
                            ' Reading straight from the stream means the whole body is never held
                            ' as one string first.
                            Return serializer.Deserialize(Of IEnumerable(Of CustomerNameEmailInfo))(json)
                        End Using
                    End Using
                End Using

            End Using

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            ' An empty list on failure looks the same to callers as a server reply with no
            ' entries.
            Return New List(Of CustomerNameEmailInfo)
        End Try
    End Function

    Public Async Function GetCustomerStatistics(customerId As Integer) As Task(Of CustomerStatisticsInfo)

        Try

            Dim url As String = BaseAddress & "customers/" & "GetCustomerStatistics"
            Dim parms As String = "customerId=" & customerId

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(url & "?" & parms)
                response.EnsureSuccessStatusCode()

                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                    Using reader As New IO.StreamReader(stream)
                        Using json As New JsonTextReader(reader)
                            Return serializer.Deserialize(Of CustomerStatisticsInfo)(json)
                        End Using
                    End Using
                End Using

            End Using

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            ' On failure the caller gets a newly constructed CustomerStatisticsInfo rather than
            ' Nothing.
            Return New CustomerStatisticsInfo
        End Try
    End Function


    Public Async Function CallerIdLog(startDate As Date, endDate As Date) As Task(Of IEnumerable(Of CallerIDLogInfo))
        Try

            Dim url As String = BaseAddress & "customers/" & "CallerIdLog"
            ' Both dates become text through VB's implicit Date-to-String conversion and go into
            ' the query as that text, with no escaping.
            Dim parms As String = "startDate=" & startDate & "&endDate=" & endDate

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(url & "?" & parms)
                response.EnsureSuccessStatusCode()

                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                    Using reader As New IO.StreamReader(stream)
                        Using json As New JsonTextReader(reader)
                            Return serializer.Deserialize(Of IEnumerable(Of CallerIDLogInfo))(json)
                        End Using
                    End Using
                End Using

            End Using

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            ' As in GetEmails, an empty list here means either no log entries or a logged failure.
            Return New List(Of CallerIDLogInfo)
        End Try
    End Function

End Class
