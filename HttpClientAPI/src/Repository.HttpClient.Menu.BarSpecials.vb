' Fetches four menu lists from GET endpoints under BaseAddress & "menu/". Each method streams the
' JSON body through the class-level serializer into a typed sequence. All four follow one pattern:
' a non-success status or a parse error is logged under the method's name and replaced by an empty
' list, so the exception does not reach the caller.
Imports System.Net.Http
Imports LormeTia
Imports SettingsHelpers.ErrorLog
Partial Public Class Repository

    Public Async Function BarModifiers() As Task(Of IEnumerable(Of BarOptional))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "menu/BarModifiers")
            response.EnsureSuccessStatusCode()
            ' Reading the stream through JsonTextReader deserializes without first buffering the
            ' whole body into a string, and the nested Using blocks dispose the reader and stream
            ' even on the early Return.
            Using stream = Await response.Content.ReadAsStreamAsync
                Using reader As New IO.StreamReader(stream)
                    Using jsonreader As New Newtonsoft.Json.JsonTextReader(reader)
                        ' A JSON body of null deserializes to Nothing, which is returned as is,
                        ' unlike the empty list from the catch.
                        Return serializer.Deserialize(Of IEnumerable(Of BarOptional))(jsonreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "BarModifiers")
            ' On failure an empty List rather than Nothing lets callers enumerate the result
            ' without a null check.
            Return New List(Of BarOptional)
        End Try
    End Function
    ''' <summary>
    ''' Same flow as BarModifiers; only the endpoint and the element type differ.
    ''' </summary>
    Public Async Function BarPrep() As Task(Of IEnumerable(Of BarPrep))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "menu/BarPrep")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync
                Using reader As New IO.StreamReader(stream)
                    Using jsonreader As New Newtonsoft.Json.JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of BarPrep))(jsonreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "BarPrep")
            Return New List(Of BarPrep)
        End Try
    End Function
    Public Async Function BarMenuSpecials() As Task(Of IEnumerable(Of BarMenuSpecial))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "menu/BarMenuSpecials")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync
                Using reader As New IO.StreamReader(stream)
                    Using jsonreader As New Newtonsoft.Json.JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of BarMenuSpecial))(jsonreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex, "BarMenuSpecials")
            Return New List(Of BarMenuSpecial)
        End Try
    End Function
    Public Async Function RegularMenuSpecials() As Task(Of IEnumerable(Of RegularMenuSpecial))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "menu/RegularMenuSpecials")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync
                Using reader As New IO.StreamReader(stream)
                    Using jsonreader As New Newtonsoft.Json.JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of RegularMenuSpecial))(jsonreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The log tag matches the method name so a failure can be traced to its endpoint.
            WriteErrorLog(ex, "RegularMenuSpecials")
            Return New List(Of RegularMenuSpecial)
        End Try
    End Function

End Class
