Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json

Partial Public Class Repository

    ''' <summary>
    ''' Asks the server whether the stock on hand covers quantity of this retail item. On failure
    ''' the result is valid, so a failed check does not block the sale.
    ''' </summary>
    Public Async Function VerifyRetailInventory(regularItem As RegularMenu, quantity As Double) As Task(Of VerifyRetailInventoryResult)
        Try
            Dim queryString = "itemId=" & regularItem.RegularItemId
            queryString &= "&quantity=" & quantity
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/VerifyRetailInventory?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using reader2 As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of VerifyRetailInventoryResult)(reader2)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return New VerifyRetailInventoryResult With {.IsValid = True}
        End Try
    End Function

    ''' <summary>
    ''' Asks the server whether the stock on hand covers the recipe of quantity of this menu item.
    ''' On failure the result is valid, so a failed check does not block the sale.
    ''' </summary>
    Public Async Function VerifyRetailItemRecipeInventory(itemId As Integer, quantity As Double) As Task(Of VerifyRetailInventoryResult)
        Try
            Dim queryString = "itemId=" & itemId
            queryString &= "&quantity=" & quantity
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/VerifyRetailItemRecipeInventory?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using reader2 As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of VerifyRetailInventoryResult)(reader2)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return New VerifyRetailInventoryResult With {.IsValid = True}
        End Try
    End Function

End Class
