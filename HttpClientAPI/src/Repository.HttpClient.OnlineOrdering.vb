' Fetches two lookup lists for online ordering, order statuses and ready times, each with a GET to
' its own route under BaseAddress. Both stream the JSON reply into the shared serializer. If the
' request, the status check or the parse throws, they log the error and return an empty list.
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository



    Public Async Function WebOrderStatusList() As Task(Of IEnumerable(Of WebOrderStatus))
        Dim rtn As IEnumerable(Of WebOrderStatus)
        Try
            Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(Me.BaseAddress & "onlineordering/WebOrderStatusList")
            ' A 4xx or 5xx reply throws HttpRequestException here, so control goes to the catch
            ' below without trying to parse an error body.
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        rtn = serializer.Deserialize(Of IEnumerable(Of WebOrderStatus))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            rtn = New List(Of WebOrderStatus)
        End Try
        Return rtn
    End Function
    Public Async Function WebOrderReadyTimeList() As Task(Of IEnumerable(Of WebOrderReadyTime))
        Dim rtn As IEnumerable(Of WebOrderReadyTime)
        Try
            Dim response As HttpResponseMessage = Await Me.HttpClient.GetAsync(Me.BaseAddress & "onlineordering/WebOrderReadyTimeList")
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonReader = New JsonTextReader(sr)
                        rtn = serializer.Deserialize(Of IEnumerable(Of WebOrderReadyTime))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' As with the status list, an error and a genuinely empty server reply look the same
            ' to the caller.
            rtn = New List(Of WebOrderReadyTime)
        End Try
        Return rtn
    End Function
End Class
