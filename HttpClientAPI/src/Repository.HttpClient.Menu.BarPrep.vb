' Sends bar prep and bar recipe data to a web API and reads back bar recipes, a regular menu item
' and whether an order is a pre-authorized bar tab. Each method builds its URL from BaseAddress
' plus a route. Request bodies are serialized with JsonConvert, while responses are read through
' the shared serializer field. Any exception is logged under the method's name and replaced by a
' fallback value (0, False, an empty list or a new RegularMenu). A caller therefore cannot tell a
' failed call from a genuine zero, false or empty answer.
Imports System.Net.Http
Imports System.Text

Imports Newtonsoft.Json

Imports SettingsHelpers
Imports LormeTia

Partial Public Class Repository

    Public Async Function SaveBarPrep(barPrep As BarPrep) As Task(Of Integer)

        Try

            Dim json As String = JsonConvert.SerializeObject(barPrep)
            ' The object is sent as a UTF-8 JSON body, using JsonConvert's default settings rather
            ' than the serializer field that reads the reply.
            Dim contentBody As New StringContent(json, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(Me.BaseAddress + "menu/" + GetAsyncMethodName("SaveBarPrep"), contentBody)
            ' A non-2xx status throws here, so HTTP errors reach the same catch block as network
            ' errors and the method returns 0.
            response.EnsureSuccessStatusCode()

            ' The body is deserialized straight from the stream without first building a string,
            ' and the nested Using blocks dispose the reader and stream even when Return runs
            ' inside them.
            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using jtr As New JsonTextReader(sr)
                        Dim result = Me.serializer.Deserialize(Of Integer)(jtr)
                        Return result
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SaveBarPrep")
            Return 0
        End Try

    End Function

    Public Async Function IsPreAuthBarTab(orderId As Integer) As Task(Of Boolean)

        Try

            ' An Integer needs no URL escaping, so plain concatenation is enough; orderId 42 gives
            ' "orderId=42".
            Dim qsp As String = "orderId=" & orderId

            ' This route is the fixed "bartabs/IsPreAuthBarTab" rather than "menu/" plus a name
            ' from GetAsyncMethodName.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(Me.BaseAddress + "bartabs/IsPreAuthBarTab?" + qsp)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using jtr As New JsonTextReader(sr)
                        Dim result = Me.serializer.Deserialize(Of Boolean)(jtr)
                        Return result
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "IsPreAuthBarTab")
            ' False is returned on any failure as well, the same as a real "not pre-authorized"
            ' answer.
            Return False
        End Try

    End Function

    Public Async Function BarRecipeUpdate(recipe As BarRecipe) As Task(Of Integer)

        Try

            Dim json As String = JsonConvert.SerializeObject(recipe)
            Dim contentBody As New StringContent(json, Encoding.UTF8, "application/json")
            ' This method follows the same post-and-read-an-Integer path as SaveBarPrep, differing
            ' only in the route name and payload type.
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(Me.BaseAddress + "menu/" + GetAsyncMethodName("BarRecipeUpdate"), contentBody)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using jtr As New JsonTextReader(sr)
                        Dim result = Me.serializer.Deserialize(Of Integer)(jtr)
                        Return result
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "BarRecipeUpdate")
            Return 0
        End Try

    End Function

    Public Async Function GetBarRecipes() As Task(Of IEnumerable(Of BarRecipe))

        Try

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(Me.BaseAddress + "menu/" + GetAsyncMethodName("GetBarRecipes"))
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using jtr As New JsonTextReader(sr)
                        Dim result = Me.serializer.Deserialize(Of IEnumerable(Of BarRecipe))(jtr)
                        Return result
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetBarRecipes")
            ' An empty list is returned on failure, so callers can still enumerate the result.
            Return New List(Of BarRecipe)
        End Try

    End Function

    Public Async Function GetRegularMenuItem(id As Integer) As Task(Of RegularMenu)

        Try

            Dim qsp As String = "id=" & id

            ' The query string follows the action name, so id 7 gives "menu/<name>?id=7".
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(Me.BaseAddress + "menu/" + GetAsyncMethodName("GetRegularMenuItem") + "?" + qsp)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As New IO.StreamReader(stream)
                    Using jtr As New JsonTextReader(sr)
                        Dim result = Me.serializer.Deserialize(Of RegularMenu)(jtr)
                        Return result
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetRegularMenuItem")
            ' On failure the caller gets a RegularMenu with default field values instead of
            ' Nothing.
            Return New RegularMenu
        End Try

    End Function

End Class
