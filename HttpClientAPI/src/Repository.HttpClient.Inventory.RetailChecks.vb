' Wraps inventory endpoints of a web API for the Repository class, sending each request through
' the shared HttpClient to a path appended directly to BaseAddress, so BaseAddress needs a
' trailing slash. Each method builds either a query string or a JSON body, checks the status code,
' then streams the JSON reply through the shared serializer into the return type. Any exception is
' written to SettingsHelpers.ErrorLog and replaced by a default: 0 for Integer and Double results,
' an empty list, or a verification result marked successful.
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Web
Imports LormeTia.HttpClientShared
Imports System.Windows
Imports System.IO
Imports SharedExtensions
Imports System.Net.Http.Headers
Imports Newtonsoft.Json.Serialization
Imports LormeTia
Imports LormeTia.EntityClasses

Partial Public Class Repository

    Public Async Function InsertInventoryAisleAndReturnId(aisleName As String) As Task(Of Integer)
        Try
            ' A null name becomes an empty string because Uri.EscapeDataString throws on null;
            ' escaping turns "Aisle 3 & 4" into "Aisle%203%20%26%204", so the ampersand cannot
            ' split the query.
            Dim queryString = "aisleName=" & Uri.EscapeDataString(If(aisleName, ""))
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/InsertInventoryAisleAndReturnID?" & queryString)
            ' A non-2xx status throws here and lands in the catch, so callers see the same default
            ' as for a network failure.
            response.EnsureSuccessStatusCode()
            ' The three nested Using blocks let the serializer read directly from the response
            ' stream without buffering the body as a string, and each reader is disposed in
            ' reverse order even though Return exits from inside them.
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using reader2 As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(reader2)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Nothing converts to 0 for Integer, so a failed call returns 0 rather than raising.
            Return Nothing
        End Try
    End Function


    Public Async Function InsertInventoryCategoryAndReturnId(categoryName As String) As Task(Of Integer)
        Try
            ' Same null and escaping handling as the aisle insert, for the category name.
            Dim queryString = "categoryName=" & Uri.EscapeDataString(If(categoryName, ""))
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/InsertInventoryCategoryAndReturnID?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using reader2 As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(reader2)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' As with the aisle insert, failure yields 0.
            Return Nothing
        End Try
    End Function

    Public Async Function InventoryHistoryReceived(rowCount As Integer) As Task(Of IEnumerable(Of InventoryReceived))
        Try
            ' rowCount goes out unescaped; an Integer converts to plain digits with no separators.
            Dim queryString = "rowCount=" & rowCount
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/InventoryHistoryReceived?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using reader2 As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of InventoryReceived))(reader2)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' An empty list instead of Nothing lets callers enumerate the result without a null
            ' check.
            Return New List(Of InventoryReceived)
        End Try
    End Function

    Public Async Function GetInventoryItemQuantityRemaining(inventoryItemId As Integer) As Task(Of Double)
        Try
            Dim queryString = "inventoryItemId=" & inventoryItemId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/GetInventoryItemQuantityRemaining?" & queryString)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using reader2 As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Double)(reader2)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Nothing here becomes 0.0, so a failed lookup reads the same as no quantity
            ' remaining.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Asks the server whether the stock on hand covers quantity of this retail item. On failure
    ''' the result is successful, so a failed check does not block the sale.
    ''' </summary>
    Public Async Function VerifyRetailInventory(regularItem As RegularMenu, quantity As Double) As Task(Of VerifyRetailInventoryResult)
        Try
            ' A null regularItem throws at this point, and the catch turns that into a successful
            ' result.
            Dim queryString = "itemId=" & regularItem.RegularItemId
            ' Invariant culture keeps the decimal point, so 1.5 is sent as "1.5" even where the
            ' current culture would write "1,5".
            queryString &= "&quantity=" & quantity.ToString(System.Globalization.CultureInfo.InvariantCulture)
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
            ' Only IsSuccessful is set; every other member of the result keeps its default value.
            Return New VerifyRetailInventoryResult With {.IsSuccessful = True}
        End Try
    End Function

    ''' <summary>
    ''' Asks the server whether the stock on hand covers the recipe of quantity of this menu item.
    ''' On failure the result is successful, so a failed check does not block the sale.
    ''' </summary>
    Public Async Function VerifyRetailItemRecipeInventory(itemId As Integer, quantity As Double) As Task(Of VerifyRetailInventoryResult)
        Try
            Dim queryString = "itemId=" & itemId
            ' Formatted invariantly for the same reason as in VerifyRetailInventory.
            queryString &= "&quantity=" & quantity.ToString(System.Globalization.CultureInfo.InvariantCulture)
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
            Return New VerifyRetailInventoryResult With {.IsSuccessful = True}
        End Try
    End Function

    Public Async Function InventoryReceivedEntry(inventoryReceived As InventoryReceived) As Task(Of Integer)
        Try
            ' Serialized with JsonConvert defaults rather than the shared serializer, so any
            ' settings on that serializer apply only to reading the reply.
            Dim Json = JsonConvert.SerializeObject(inventoryReceived)
            ' The body is sent as UTF-8 with an application/json content type.
            Dim response = Await HttpClient.PostAsync(BaseAddress & "inventory/InventoryReceivedEntry", New StringContent(Json, System.Text.Encoding.UTF8, "application/json"))
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using reader2 As JsonTextReader = New JsonTextReader(reader)
                        ' The server's reply is read as a single Integer.
                        Return serializer.Deserialize(Of Integer)(reader2)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Failure yields 0, the default of Integer.
            Return Nothing
        End Try
    End Function

End Class
