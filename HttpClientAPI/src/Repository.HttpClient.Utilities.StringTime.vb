' Five async GET calls fetch values from the "utilities/" routes under BaseAddress, using the
' class's shared HttpClient and serializer. Each call builds the URL, with an optional query
' string, and calls EnsureSuccessStatusCode. It then streams the JSON body through a reader chain
' into one typed value. Any exception is written to ErrorLog. GetString, KeyboardMap and
' BitmapImageFromId then return a fallback value, while GetTime and
' TabletServerLateCustomerReceipts rethrow.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function GetString(settingKey As String) As Task(Of String)
        Try
            Dim queryString As String = "settingKey=" & settingKey
            ' For settingKey "X", the URL is BaseAddress, then "utilities/", then the result of
            ' GetAsyncMethodName("GetString"), then "?settingKey=X".
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/" & GetAsyncMethodName("GetString") & "?" & queryString)
            ' A non-2xx status throws here, so the Catch handles it the same way as a network or
            ' parse failure.
            response.EnsureSuccessStatusCode()
            ' The Using blocks dispose of the stream, reader and JSON reader even when Return
            ' leaves from inside them.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonreader As New JsonTextReader(reader)
                        ' The body must be a JSON string literal, so the text "abc" in quotes
                        ' yields abc.
                        Return serializer.Deserialize(Of String)(jsonreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers can detect failure only by comparing the result with the literal "error".
            Return "error"
        End Try
    End Function

    Public Async Function GetTime(settingKey As String) As Task(Of Date)
        Try
            Dim queryString As String = "settingKey=" & settingKey
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/" & GetAsyncMethodName("GetTime") & "?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonreader As New JsonTextReader(reader)
                        ' Json.NET turns the JSON date text into a Date, and any text it cannot
                        ' parse throws into the Catch below.
                        Return serializer.Deserialize(Of Date)(jsonreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure the error is logged and passed on to the caller, since the local
            ' clock is not server time.
            Throw
        End Try
    End Function

    Public Async Function KeyboardMap() As Task(Of IEnumerable(Of KeyboardMap))
        Try
            ' This call has no query string; the route comes only from
            ' GetAsyncMethodName("KeyboardMap").
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/" & GetAsyncMethodName("KeyboardMap"))
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonreader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of KeyboardMap))(jsonreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list comes back instead of Nothing, so callers can enumerate the result
            ' without a null check.
            Return New List(Of KeyboardMap)
        End Try
    End Function

    Public Async Function BitmapImageFromId(id As Integer) As Task(Of Byte())
        Try
            ' Concatenation turns the Integer into text, so id 42 gives "id=42".
            Dim queryString As String = "id=" & id
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/" & GetAsyncMethodName("BitmapImageFromId") & "?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonreader As New JsonTextReader(reader)
                        ' Json.NET reads a Byte() from a base64-encoded JSON string.
                        Return serializer.Deserialize(Of Byte())(jsonreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers must check for Nothing before using the bytes.
            Return Nothing
        End Try
    End Function

    Public Async Function TabletServerLateCustomerReceipts(minutes As Integer) As Task(Of Integer)
        Try
            Dim queryString As String = "minutes=" & minutes
            ' This route is written out in full rather than built by GetAsyncMethodName, so
            ' minutes 15 requests "utilities/TabletServerLateCustomerReceipts?minutes=15".
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/TabletServerLateCustomerReceipts?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonreader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jsonreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Zero means "no late receipts", so a failed call is logged and passed on to the
            ' caller instead.
            Throw
        End Try
    End Function

End Class
