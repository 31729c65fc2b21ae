' Four GET lookups against the menu endpoints, each building a one-parameter query string,
' awaiting the response, checking its status and deserializing the streamed JSON body with the
' shared serializer. The action segment of each route comes from GetAsyncMethodName() rather than
' from a literal string as in the bar tab lookup. On any exception each method logs the error and
' returns a new empty list, so callers get an empty collection instead of an exception.
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository


    Public Async Function MenuCategoriesByMenuType(isBarMenu As Boolean) As Task(Of IEnumerable(Of MenuCategory))
        Try
            ' A Boolean concatenates as its text, so isBarMenu True produces the query
            ' "isBarMenu=True".
            Dim querystring = "isBarMenu=" & isBarMenu
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName() & "?" & querystring)
            response.EnsureSuccessStatusCode()
            Dim stream = Await response.Content.ReadAsStreamAsync()
            Using (stream)
                Using reader As New IO.StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        ' A JSON null body deserializes to Nothing rather than to an empty list,
                        ' so only the catch path guarantees a non-null result.
                        Return (serializer.Deserialize(Of IEnumerable(Of MenuCategory))(jsonReader))
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of MenuCategory)
        End Try
    End Function

    Public Async Function BarMenuSpecialsById(barItemId As Int32) As Task(Of IEnumerable(Of BarMenuSpecial))
        Try
            ' The id is sent as bare digits, such as "barItemId=17", so it needs no URL escaping.
            Dim querystring = "barItemId=" & barItemId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName() & "?" & querystring)
            response.EnsureSuccessStatusCode()
            Dim stream = Await response.Content.ReadAsStreamAsync()
            Using (stream)
                Using reader As New IO.StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return (serializer.Deserialize(Of IEnumerable(Of BarMenuSpecial))(jsonReader))
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Logging comes before the empty fallback. An empty result with a logged error means
            ' the request failed, while one without a log means the server returned no specials.
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of BarMenuSpecial)
        End Try
    End Function

    Public Async Function RegularMenuSpecialsById(regularItemId As Int32) As Task(Of IEnumerable(Of RegularMenuSpecial))
        Try
            Dim querystring = "regularItemId=" & regularItemId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName() & "?" & querystring)
            response.EnsureSuccessStatusCode()
            Dim stream = Await response.Content.ReadAsStreamAsync()
            Using (stream)
                Using reader As New IO.StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return (serializer.Deserialize(Of IEnumerable(Of RegularMenuSpecial))(jsonReader))
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The fallback list is typed as RegularMenuSpecial so that it matches the declared
            ' return type.
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of RegularMenuSpecial)
        End Try
    End Function

    Public Async Function RegularMenuModifierGroups(Optional isBackOffice As Boolean = False) As Task(Of IEnumerable(Of OptionalGroup))
        Try
            ' When isBackOffice is left at its default, the query still sends "isBackOffice=False"
            ' explicitly rather than omitting the parameter.
            Dim querystring = "isBackOffice=" & isBackOffice
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName() & "?" & querystring)
            response.EnsureSuccessStatusCode()
            Dim stream = Await response.Content.ReadAsStreamAsync()
            Using (stream)
                Using reader As New IO.StreamReader(stream)
                    Using jsonReader As New JsonTextReader(reader)
                        Return (serializer.Deserialize(Of IEnumerable(Of OptionalGroup))(jsonReader))
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of OptionalGroup)
        End Try
    End Function

End Class
