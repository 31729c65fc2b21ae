' Inserts and list lookups for inventory data, each done by building a query string, sending a GET
' to an inventory endpoint under BaseAddress through the class's shared HttpClient, and
' stream-deserializing the JSON reply with the shared serializer. Every method catches any
' exception, writes it to ErrorLog and returns a default instead of rethrowing.
Imports System.IO
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository
    Public Async Function InsertInventoryRecipe(inventoryItemId As Integer, itemId As Integer, itemTypeId As Integer, quantity As Double) As Task(Of Boolean)
        Try
            Dim queryStr As String
            ' The ids are Integers, so they need no URL escaping.
            queryStr = "inventoryItemId=" & inventoryItemId
            queryStr += "&itemId=" & itemId
            queryStr += "&itemTypeId=" & itemTypeId
            ' Invariant culture keeps a period as the decimal separator whatever the machine
            ' locale, so 2.5 is sent as "2.5" and not "2,5".
            queryStr += "&quantity=" & quantity.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/InsertInventoryRecipe?" & queryStr)
            ' A non-success status throws here, sending control to the Catch block.
            response.EnsureSuccessStatusCode()
            ' The readers are disposed innermost first, and the body is read as a stream instead
            ' of being loaded whole into a string.
            Using stream = Await response.Content.ReadAsStreamAsync(), reader = New StreamReader(stream), json = New JsonTextReader(reader)
                Return serializer.Deserialize(Of Boolean)(json)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing in a Boolean function becomes False, so a failed call looks the same as an
            ' insert the server answered with false.
            Return Nothing
        End Try
    End Function
    Public Async Function InsertInventorySupplierAndReturnId(supplierName As String) As Task(Of Integer)
        Try
            Dim queryStr As String
            ' If() turns a Nothing name into an empty string before escaping, and escaping keeps
            ' characters such as & or spaces from breaking the query, e.g. "A & B" becomes
            ' "A%20%26%20B".
            queryStr = "supplierName=" & Uri.EscapeDataString(If(supplierName, String.Empty))
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/InsertInventorySupplierAndReturnID?" & queryStr)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync(), reader = New StreamReader(stream), json = New JsonTextReader(reader)
                Return serializer.Deserialize(Of Integer)(json)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing becomes 0 here, which callers cannot tell apart from a returned id of 0.
            Return Nothing
        End Try
    End Function
    Public Async Function InsertInventoryUnitAndReturnId(unitName As String) As Task(Of Integer)
        Try
            Dim queryStr As String
            queryStr = "unitName=" & Uri.EscapeDataString(If(unitName, String.Empty))
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/InsertInventoryUnitAndReturnID?" & queryStr)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync(),
                reader = New StreamReader(stream),
                json = New JsonTextReader(reader)
                Return serializer.Deserialize(Of Integer)(json)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    Public Async Function GetInventoryAislesList() As Task(Of IEnumerable(Of InventoryAisle))
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/GetInventoryAislesList")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync(),
                reader = New StreamReader(stream),
                json = New JsonTextReader(reader)
                ' A JSON null body deserializes to Nothing, not an empty list.
                Return serializer.Deserialize(Of IEnumerable(Of InventoryAisle))(json)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Only an exception gives this empty list.
            Return New List(Of InventoryAisle)
        End Try
    End Function
    Public Async Function GetInventorySuppliersList() As Task(Of IEnumerable(Of Supplier))
        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "inventory/GetInventorySuppliersList")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync(),
                reader = New StreamReader(stream),
                json = New JsonTextReader(reader)
                Return serializer.Deserialize(Of IEnumerable(Of Supplier))(json)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of Supplier)
        End Try
    End Function
End Class
