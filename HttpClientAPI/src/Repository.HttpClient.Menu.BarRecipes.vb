' Fetches five menu collections (bar recipe categories, bar recipes, combos, event pricing and the
' bar menu) from a web API. Each method sends a GET through the shared httpClient to BaseAddress
' plus a "menu/..." path, checks the status, and streams the JSON body through the shared
' serializer into a typed sequence. Any failure (network, non-success status or unreadable JSON)
' is written to ErrorLog and replaced by an empty list, so callers cannot tell a failed call from
' an empty menu. The methods share only the client, base address and serializer, and need no
' particular call order.
Imports LormeTia
Imports SettingsHelpers
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net.Http

Partial Public Class Repository

    Public Async Function BarRecipeCategories() As Task(Of IEnumerable(Of LormeTia.BarRecipeCategory))
        Try
            ' The URL is built by plain concatenation, so BaseAddress must end with a slash: a
            ' base ending in "/api/" yields ".../api/menu/BarRecipeCategories", while one ending
            ' in "/api" would yield ".../apimenu/BarRecipeCategories".
            Dim response As HttpResponseMessage = Await httpClient.GetAsync(BaseAddress & "menu/BarRecipeCategories")
            ' A non-2xx status throws here, and the Catch below turns it into an empty result.
            response.EnsureSuccessStatusCode()
            ' Reading the body as a stream lets the serializer parse it incrementally instead of
            ' buffering it as a string; disposing the readers also closes this stream.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        ' Deserialization completes before the Using blocks dispose the readers; a
                        ' body that is the JSON literal null returns Nothing rather than an empty
                        ' list.
                        Return serializer.Deserialize(Of IEnumerable(Of LormeTia.BarRecipeCategory))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The unqualified type name resolves through Imports LormeTia.
            Return New List(Of BarRecipeCategory)
        End Try
    End Function

    Public Async Function BarRecipes() As Task(Of IEnumerable(Of LormeTia.BarRecipe))
        Try
            Dim response As HttpResponseMessage = Await httpClient.GetAsync(BaseAddress & "menu/BarRecipes")
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of LormeTia.BarRecipe))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' As in every method here, the exception is logged and swallowed, so awaiting callers
            ' never see it.
            Return New List(Of LormeTia.BarRecipe)
        End Try
    End Function

    Public Async Function Combos() As Task(Of IEnumerable(Of LormeTia.Combo))
        Try
            Dim response As HttpResponseMessage = Await httpClient.GetAsync(BaseAddress & "menu/Combos")
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of LormeTia.Combo))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of LormeTia.Combo)
        End Try
    End Function

    Public Async Function EventPricing() As Task(Of IEnumerable(Of LormeTia.EventPricing))
        Try
            Dim response As HttpResponseMessage = Await httpClient.GetAsync(BaseAddress & "menu/EventPricing")
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of LormeTia.EventPricing))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of LormeTia.EventPricing)
        End Try
    End Function

    Public Async Function BarMenu() As Task(Of IEnumerable(Of LormeTia.BarMenu))
        Try
            Dim response As HttpResponseMessage = Await httpClient.GetAsync(BaseAddress & "menu/BarMenu")
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of LormeTia.BarMenu))(jsonReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list here means either no bar menu entries or a failed request; only
            ' ErrorLog distinguishes the two.
            Return New List(Of LormeTia.BarMenu)
        End Try
    End Function
End Class
