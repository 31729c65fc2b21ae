' Fetches menu-related lists from a web API through the shared HttpClient. Each method appends a
' fixed "menu/..." path to BaseAddress, awaits a GET, and streams the JSON body through the shared
' serializer into a typed sequence. Any exception is logged through ErrorLog and turned into a
' Nothing result, so callers must check for Nothing rather than rely on an exception.
Imports System.IO
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports SharedExtensions


Partial Public Class Repository

    Public Async Function GetBarPrep(orderAlphabetically As Boolean) As Task(Of IEnumerable(Of BarPrep))

        Try
            ' The Boolean is interpolated as True or False in the query string. BaseAddress is
            ' concatenated without a separator, so it needs a trailing slash: a base of api/ gives
            ' api/menu/barprep.
            Dim response = Await HttpClient.GetAsync(BaseAddress + $"menu/barprep?orderAlphabetically={orderAlphabetically}")
            ' A non-success status throws HttpRequestException, which goes to the Catch, so an
            ' error body is never deserialized.
            response.EnsureSuccessStatusCode()
            ' Reading the stream directly avoids buffering the body as a string. Using disposes
            ' all three readers when Return leaves the block.
            Using stream = Await response.Content.ReadAsStreamAsync(), sr = New StreamReader(stream), jsontextreader = New JsonTextReader(sr)
                ' A JSON null body also returns Nothing, which looks the same as a failure.
                Return serializer.Deserialize(Of IEnumerable(Of BarPrep))(jsontextreader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Failure returns Nothing, not an empty sequence.
            Return Nothing
        End Try

    End Function

    Public Async Function GetBarMenuSpecials() As Task(Of IEnumerable(Of BarMenuSpecial))

        Try
            ' This uses the same fetch-and-deserialize pattern as GetBarPrep, with no query
            ' string.
            Dim response = Await HttpClient.GetAsync(BaseAddress + $"menu/barmenuspecials")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync(), sr = New StreamReader(stream), jsontextreader = New JsonTextReader(sr)
                Return serializer.Deserialize(Of IEnumerable(Of BarMenuSpecial))(jsontextreader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    Public Async Function GetRegularMenuSpecials() As Task(Of IEnumerable(Of RegularMenuSpecial))

        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress + $"menu/regularmenuspecials")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync(), sr = New StreamReader(stream), jsontextreader = New JsonTextReader(sr)
                Return serializer.Deserialize(Of IEnumerable(Of RegularMenuSpecial))(jsontextreader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Combos follow the same pattern and have the same Nothing-on-failure rule.
    ''' </summary>
    Public Async Function GetCombos() As Task(Of IEnumerable(Of Combo))

        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress + $"menu/combos")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync(), sr = New StreamReader(stream), jsontextreader = New JsonTextReader(sr)
                Return serializer.Deserialize(Of IEnumerable(Of Combo))(jsontextreader)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    Public Async Function GetBarRecipeCategories() As Task(Of IEnumerable(Of BarRecipeCategory))

        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress + $"menu/barrecipecategories")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync(), sr = New StreamReader(stream), jsontextreader = New JsonTextReader(sr)
                Return serializer.Deserialize(Of IEnumerable(Of BarRecipeCategory))(jsontextreader)
            End Using
        Catch ex As Exception
            ' The exception is logged but not rethrown, so its details reach only the error log.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

End Class
