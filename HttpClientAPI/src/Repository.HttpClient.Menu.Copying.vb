' Client calls that copy menu items and their modifiers, special prices and inventory, and save a
' regular-menu special, through a remote web API. Each method builds the URL from BaseAddress,
' "menu/" and the GetAsyncMethodName segment, sends the request, and reads the JSON response body
' with the shared serializer. Any failure is written to the error log and turned into a default
' result (0 or False) instead of being thrown to the caller.
Imports System.Text
Imports LormeTia
Imports System.IO
Imports System.Net.Http
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository


    Public Async Function CopyRegularMenuItem(itemName As String, cloneItemId As Integer, selectedMenuCategoryId As Integer) As Task(Of Integer)
        Try
            ' Escaping keeps reserved characters from breaking the query: "Fish & Chips" becomes
            ' "Fish%20%26%20Chips", so the ampersand does not start a new parameter. A null name
            ' is sent as an empty value, and the integer IDs need no escaping.
            Dim qStr = $"itemName={Uri.EscapeDataString(If(itemName, ""))}"
            qStr &= $"&cloneItemId={cloneItemId}"
            qStr &= $"&selectedMenuCategoryId={selectedMenuCategoryId}"

            Dim response = Await HttpClient.GetAsync(BaseAddress & $"menu/{GetAsyncMethodName}?{qStr}")
            ' A non-success status throws here; the Catch below turns it into a return of 0.
            response.EnsureSuccessStatusCode()

            ' The Using block disposes the JSON reader, the StreamReader and the response stream
            ' once the value is read.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync(), sr = New StreamReader(stream), reader = New JsonTextReader(sr)
                Return serializer.Deserialize(Of Integer)(reader)
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' A failure returns 0, which callers cannot tell apart from a 0 that the server
            ' returned.
            Return 0
        End Try
    End Function

    Public Async Function CopyModifiers(existingItemId As Integer, newItemId As Integer) As Task(Of Boolean)
        Try
            Dim qStr = $"existingItemId={existingItemId}"
            qStr &= $"&newItemId={newItemId}"

            Dim response = Await HttpClient.GetAsync(BaseAddress & $"menu/{GetAsyncMethodName}?{qStr}")
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync(), sr = New StreamReader(stream), reader = New JsonTextReader(sr)
                Return serializer.Deserialize(Of Boolean)(reader)
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function CopyRegularMenuSpecialPrices(existingItemId As Integer, newItemId As Integer) As Task(Of Boolean)
        Try
            Dim qStr = $"existingItemId={existingItemId}"
            qStr &= $"&newItemId={newItemId}"

            Dim response = Await HttpClient.GetAsync(BaseAddress & $"menu/{GetAsyncMethodName}?{qStr}")
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync(), sr = New StreamReader(stream), reader = New JsonTextReader(sr)
                Return serializer.Deserialize(Of Boolean)(reader)
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function CopyInventory(existingItemId As Integer, newItemId As Integer, isBarMenu As Boolean) As Task(Of Boolean)
        Try
            Dim qStr = $"existingItemId={existingItemId}"
            qStr &= $"&newItemId={newItemId}"
            ' The Boolean interpolates as "True" or "False".
            qStr &= $"&isBarMenu={isBarMenu}"

            Dim response = Await HttpClient.GetAsync(BaseAddress & $"menu/{GetAsyncMethodName}?{qStr}")
            response.EnsureSuccessStatusCode()

            Using stream As Stream = Await response.Content.ReadAsStreamAsync(), sr = New StreamReader(stream), reader = New JsonTextReader(sr)
                Return serializer.Deserialize(Of Boolean)(reader)
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function


    Public Async Function SaveRegularMenuSpecial(regularMenuSpecial As LormeTia.RegularMenuSpecial) As Task(Of Integer)
        Try
            ' The request body uses JsonConvert's default settings rather than the shared
            ' serializer that reads the response.
            Dim jsonStr = JsonConvert.SerializeObject(regularMenuSpecial)

            Dim content = New StringContent(jsonStr, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & $"menu/{GetAsyncMethodName}", content)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync(),
                      sr = New StreamReader(stream),
                      reader = New JsonTextReader(sr)
                Return serializer.Deserialize(Of Integer)(reader)

            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            ' As in the other methods, a logged failure returns 0, which matches a 0 that the
            ' server returned.
            Return 0
        End Try
    End Function

End Class
