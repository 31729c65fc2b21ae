' Loads three lookup lists from the API's "utilities/" routes: removed-item reasons, no-sale
' reasons and refund reasons. All three methods follow the same pattern. Each sends a GET to
' BaseAddress plus a fixed lowercase path, fails on a non-success status and streams the JSON
' array through the shared serializer into the matching reason type. On any exception, each one
' logs under its own method name and returns an empty list.
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports SharedMethods
Imports SharedMethods.ExtensionMethods
Imports SettingsHelpers
Imports LormeTia
Imports System.Threading.Tasks
Imports System.IO

Partial Public Class Repository

    Public Async Function GetRemovedItemReasons() As Task(Of IEnumerable(Of RemovedItemReason))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.
                GetAsync(BaseAddress &
                         "utilities/" & "removeditemreasons")
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New IO.StreamReader(stream)
                    Using json As New JsonTextReader(reader)
                        ' A JSON array maps to the IEnumerable; a literal null body would
                        ' deserialize to Nothing rather than an empty list.
                        Return (serializer.Deserialize(Of IEnumerable(Of RemovedItemReason))(json))
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetRemovedItemReasons")
            ' An empty list instead of an exception lets callers bind or loop without a Try, but
            ' they cannot tell a failed load from a server with no reasons defined.
            Return New List(Of RemovedItemReason)
        End Try
    End Function


    ''' <summary>
    ''' Same flow as GetRemovedItemReasons, against the "nosalereasons" route.
    ''' </summary>
    Public Async Function GetNoSaleReasons() As Task(Of IEnumerable(Of NoSaleReason))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.
                GetAsync(BaseAddress &
                         "utilities/" & "nosalereasons")
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New IO.StreamReader(stream)
                    Using json As New JsonTextReader(reader)
                        Return (serializer.Deserialize(Of IEnumerable(Of NoSaleReason))(json))
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetNoSaleReasons")
            Return New List(Of NoSaleReason)
        End Try
    End Function

    ''' <summary>
    ''' Same flow again, for "refundreasons"; a change to the error handling has to be repeated in
    ''' all three methods.
    ''' </summary>
    Public Async Function GetRefundReasons() As Task(Of IEnumerable(Of RefundReason))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.
                GetAsync(BaseAddress &
                         "utilities/" & "refundreasons")
            response.EnsureSuccessStatusCode()
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New IO.StreamReader(stream)
                    Using json As New JsonTextReader(reader)
                        Return (serializer.Deserialize(Of IEnumerable(Of RefundReason))(json))
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetRefundReasons")
            Return New List(Of RefundReason)
        End Try
    End Function

End Class
