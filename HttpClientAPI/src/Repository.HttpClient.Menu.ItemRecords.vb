' Fetches menu records from a web API as JSON: five async functions, each sending a GET to
' BaseAddress plus "menu/" plus the segment returned by GetAsyncMethodName(), with integer ids as
' query parameters. Each reads the response body as a stream and deserializes it with the shared
' serializer field. Any failure, including a non-success status, is logged through WriteErrorLog.
' The function then returns an empty default instead of throwing, so callers cannot tell a failure
' from a real empty result.
Imports System.Net.Http
Imports LormeTia
Imports System.Threading.Tasks
Imports SettingsHelpers.ErrorLog
Imports System.IO
Imports Newtonsoft.Json

Partial Public Class Repository


    Public Async Function GetBarMenuItem(id As Integer) As Task(Of BarMenu)
        Try
            ' Integers are concatenated directly, so no URL escaping is needed; for id 7 the
            ' request ends in "?id=7".
            Dim param = "id=" & id
            Dim result As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName() & "?" & param)
            ' A non-2xx status throws here, which sends control to the Catch block and its default
            ' value.
            result.EnsureSuccessStatusCode()

            Using stream As Stream = Await result.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jreader As New JsonTextReader(reader)
                        ' Returning inside the nested Using blocks disposes the JSON reader, the
                        ' text reader and the stream after deserialization finishes.
                        Return serializer.Deserialize(Of BarMenu)(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' A fresh BarMenu with default field values stands in for the record on any error.
            Return New BarMenu
        End Try
    End Function
    Public Async Function GetNewBarMenuItemId() As Task(Of Integer)
        Try
            Dim result As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName())
            result.EnsureSuccessStatusCode()

            Using stream As Stream = Await result.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jreader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' Zero is the failure value, so callers should not treat 0 as a valid new id.
            Return 0
        End Try
    End Function

    Public Async Function GetModifierItem(id As Integer) As Task(Of _Optional)
        Try
            Dim param = "id=" & id
            Dim result As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName() & "?" & param)
            result.EnsureSuccessStatusCode()

            Using stream As Stream = Await result.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jreader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of _Optional)(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' On error, a new default _Optional is returned.
            Return New _Optional
        End Try
    End Function
    Public Async Function GetMenuCategory(id As Integer) As Task(Of MenuCategory)
        Try
            Dim param = "id=" & id
            Dim result As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName() & "?" & param)
            result.EnsureSuccessStatusCode()

            Using stream As Stream = Await result.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jreader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of MenuCategory)(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' On error, a new MenuCategory with default values is returned.
            Return New MenuCategory
        End Try
    End Function

    Public Async Function MenuItemsInCategoryById(menuItemId As Integer,
                                                  menuCategoryId As Integer) As Task(Of IEnumerable(Of Integer))
        Try
            Dim param = "menuItemId=" & menuItemId
            ' Both ids go into the query; for 3 and 5 it becomes "menuItemId=3&menuCategoryId=5".
            param &= "&menuCategoryId=" & menuCategoryId
            Dim result As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName() & "?" & param)
            result.EnsureSuccessStatusCode()

            Using stream As Stream = Await result.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jreader As New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of Integer))(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' On failure an empty list is returned, so callers can enumerate the result without a
            ' null check.
            Return New List(Of Integer)
        End Try
    End Function

End Class
