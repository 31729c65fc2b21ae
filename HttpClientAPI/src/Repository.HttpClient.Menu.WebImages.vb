' Calls the web service's menu routes to read an item's recipe, read a markup value, fetch a
' stored web image and clear that image. Each method builds its query from integer ids and appends
' it to BaseAddress, "menu/" and the name from GetAsyncMethodName. It then awaits a GET, requires
' a success status and deserializes the body with the shared serializer. On any failure it logs to
' ErrorLog and returns a neutral value instead of throwing.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.IO
Imports System.Net.Http

Partial Public Class Repository
    Public Async Function GetMenuItemRecipe(itemTypeId As Integer, itemId As Integer) As Task(Of IEnumerable(Of InventoryItemAssignment))
        Try
            ' For itemTypeId 2 and itemId 15 the query becomes itemTypeId=2&itemId=15; the values
            ' are plain integers, so they need no URL encoding.
            Dim query = "itemTypeId=" & itemTypeId
            query &= "&itemId=" & itemId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName & "?" & query)
            response.EnsureSuccessStatusCode()
            ' The stream, reader and JSON reader are nested so that each is disposed when Return
            ' leaves the block, after the value has been deserialized.
            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of InventoryItemAssignment))(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A new empty list is returned on failure, so callers can enumerate the result without
            ' first checking for Nothing.
            Return New List(Of InventoryItemAssignment)
        End Try
    End Function

    Public Async Function GetMenuCategoryMarkup(itemId As Integer, itemTypeId As Integer) As Task(Of Double)
        Try
            Dim query = "itemId=" & itemId
            query &= "&itemTypeId=" & itemTypeId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName() & "?" & query)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Double)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A 0 here looks the same as a markup of 0 sent by the service.
            Return 0
        End Try
    End Function

    Public Async Function GetWebImage(menuItemId As Integer) As Task(Of Byte())
        Try
            Dim query = "menuItemId=" & menuItemId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName() & "?" & query)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(sr)
                        ' Json.NET reads a byte array from a base64 string in the JSON body.
                        Return serializer.Deserialize(Of Byte())(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Unlike the recipe call, a failure here yields Nothing, so callers must check for it
            ' before using the bytes.
            Return Nothing
        End Try
    End Function

    Public Async Function ClearWebImage(menuItemId As Integer) As Task(Of Boolean)
        Try
            Dim query = "menuItemId=" & menuItemId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName() & "?" & query)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync
                Using sr As StreamReader = New StreamReader(stream)
                    Using jsonTextReader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' False covers both a false reply from the service and any failure of the request or
            ' of parsing.
            Return False
        End Try
    End Function

End Class
