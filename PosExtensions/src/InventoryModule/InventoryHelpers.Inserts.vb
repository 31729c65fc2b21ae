' Adds inventory items, recipe assignments, suppliers and units to SQL Server tables, then reads
' the highest id back from the same table and returns it as the new row's id. Text values go in as
' parameters through ExecuteNonQueryWithParametersAsync, which opens and closes its own
' connection. The id lookup runs afterwards on a second connection, so the returned value is
' whatever id is largest once the insert has finished. Every public method logs exceptions and
' returns 0 or False instead of throwing, so callers must treat 0 as "no id".
Imports PosExtensions.Common.DbHelpers
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports System.Data.Entity
Namespace InventoryModule
Partial Public Class InventoryHelpers
    ''' <summary>
    ''' Returns the new InventoryId, or 0 if any step throws. The SQL contains 24 columns and 24
    ''' values that pair up by position, so adding a column means adding its value at the same place
    ''' in the VALUES list.
    ''' </summary>
    Public Shared Async Function InsertInventoryItem(ByVal inventoryItem As Inventory) As Task(Of Int32)

        Try

            Dim sql As String = "INSERT INTO Inventory"
            sql &= "(ItemName, InventoryCategoryId, ItemNotes, AisleId, RetailAisleId, SupplierId, SecondarySupplierId, Disable, InventoryUnitId, CaseCost, ItemsPerPack, PacksPerCase, UnitSKU, PackSKU, CaseSKU, ReorderLevel, MaximumQuantity, CurrentQuantityEstimate, CurrentQuantityActual, TimeDateStamp, InventoryTypeId, QBCurrentDayUsage, CarryOutOnly, CountTime) "
            sql &= "VALUES ("
            With inventoryItem
                sql &= "@ItemName, "
                ' The id properties are written straight into the SQL text. Only the four string
                ' fields are sent as parameters.
                sql &= .InventoryCategoryId & ", "
                sql &= "'', "
                sql &= .AisleId & ", "
                ' The same AisleId fills both AisleId and RetailAisleId.
                sql &= .AisleId & ", "
                sql &= .SupplierId & ", "
                ' SecondarySupplierId and Disable start at 0. Later literals give CaseCost 0,
                ' ItemsPerPack 1 and PacksPerCase 0.
                sql &= "0, "
                sql &= "0, "
                sql &= .InventoryUnitId & ", "
                sql &= "0, "
                sql &= "1, "
                sql &= "0, "
                sql &= "@UnitSKU, "
                sql &= "@PackSKU, "
                sql &= "@CaseSKU, "
                ' ReorderLevel, MaximumQuantity and both quantity columns start at 0.
                sql &= "0, "
                sql &= "0, "
                sql &= "0, "
                sql &= "0, "
                ' The server clock stamps TimeDateStamp, and InventoryTypeId is always 2 for items
                ' inserted here.
                sql &= "GetDate(), "
                sql &= "2, "
                sql &= "0, "
                sql &= "0, "
                sql &= "0"
            End With
            sql &= ")"
            ' Nothing strings become empty strings, so these columns never receive NULL from this
            ' method.
            Await ExecuteNonQueryWithParametersAsync(sql,
                New SqlClient.SqlParameter("@ItemName", If(inventoryItem.ItemName, String.Empty)),
                New SqlClient.SqlParameter("@UnitSKU", If(inventoryItem.UnitSKU, String.Empty)),
                New SqlClient.SqlParameter("@PackSKU", If(inventoryItem.PackSKU, String.Empty)),
                New SqlClient.SqlParameter("@CaseSKU", If(inventoryItem.CaseSKU, String.Empty)))
            Dim inventoryId As Integer = 0
            ' The new id is taken to be the highest InventoryId. If the table is empty, the result
            ' stays 0.
            sql = "Select Top 1 InventoryId From Inventory Order By InventoryId Desc"
            Dim cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            cn.Open()
            Dim cmd As New SqlClient.SqlCommand(sql, cn)
            Dim rdr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
            With rdr
                Do While Await .ReadAsync
                    ' Top 1 yields at most one row, and IntOrDefault falls back to 0 for that
                    ' value.
                    inventoryId = IntOrDefault(!InventoryId, 0)
                Loop
            End With
            cmd.Dispose()
            rdr.Close()
            cn.Close()
            cn.Dispose()
            Return inventoryId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "InsertInventoryItem")
            ' This also returns 0 when the insert succeeded but reading the id back failed.
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Keeps the assignment row for (inventoryItemId, itemId, itemTypeId) in step with quantity. A
    ''' positive quantity updates existing rows or inserts one new row. A zero or negative quantity
    ''' deletes existing rows. For example, quantity 2.5 with a matching row sets Quantity to 2.5,
    ''' while quantity 0 with no match writes nothing and still returns True.
    ''' </summary>
    Public Shared Async Function InsertInventoryRecipe(ByVal inventoryItemId As Int32, ByVal itemId As Int32, ByVal itemTypeId As Int32, ByVal quantity As Double) As Task(Of Boolean)
        Try
            Dim sql As String = "Select MenuRecipeId From InventoryItemAssignments Where InventoryId = " & inventoryItemId
            sql &= " And ItemId = " & itemId.ToString & " And ItemTypeId = " & itemTypeId.ToString
            Dim cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            cn.Open()
            Dim cmd As New SqlClient.SqlCommand(sql, cn)
            Dim rdr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
            With rdr
                If .HasRows Then
                    Do While Await .ReadAsync
                        If quantity > 0 Then
                            ' Str always uses a period as the decimal separator, whatever the
                            ' current culture, so the number stays valid SQL text; for example,
                            ' Str(2.5) gives " 2.5".
                            sql = "Update InventoryItemAssignments Set Quantity = " & Str(quantity) & " Where MenuRecipeId = " & !MenuRecipeId
                        Else
                            sql = "Delete From InventoryItemAssignments Where MenuRecipeId = " & !MenuRecipeId
                        End If
                        ' Every matching row gets the same update or delete, one statement per
                        ' row.
                        Await mAdo.SqlExecuteAsync(sql)
                    Loop
                Else
                    If quantity > 0 Then
                        sql = "Insert Into InventoryItemAssignments (InventoryId, ItemId, Quantity, ItemTypeId) Values (" & inventoryItemId & ", "
                        sql &= itemId.ToString & ", " & Str(quantity) & ", " & itemTypeId & ")"
                        Await mAdo.SqlExecuteAsync(sql)
                    End If
                End If
            End With
            cmd.Dispose()
            rdr.Close()
            cn.Close()
            cn.Dispose()
            ' This returns True whether or not a row was written; False means an exception was
            ' logged.
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "InsertInventoryRecipe")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Creates an enabled, non-preferred supplier with placeholder text in the contact fields and
    ''' returns its id, found as the highest SupplierId, or 0 on failure.
    ''' </summary>
    Public Shared Async Function InsertInventorySupplierAndReturnId(ByVal supplierName As String) As Task(Of Int32)
        Try
            Dim sql As String = "Insert Into Suppliers (Supplier, Disable, Address, Phone, Hours, AdditionalNotes, IsPreferred) Values "
            sql &= "(@Supplier, " & "0, " & "'enter address', " & "'enter phone', " & "'enter hours', " & "'enter additional notes', " & "0)"
            Await ExecuteNonQueryWithParametersAsync(sql, New SqlClient.SqlParameter("@Supplier", If(supplierName, String.Empty)))
            sql = "Select Top 1 SupplierId From Suppliers Order By SupplierId Desc"
            Dim cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            cn.Open()
            Dim cmd As New SqlClient.SqlCommand(sql, cn)
            Dim rdr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
            Dim supplierId As Integer = 0
            With rdr
                Do While Await .ReadAsync
                    ' Unlike the other lookups, this assigns the column directly without
                    ' IntOrDefault.
                    supplierId = !SupplierId
                Loop
            End With
            cmd.Dispose()
            rdr.Close()
            cn.Close()
            cn.Dispose()
            Return supplierId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "InsertInventorySupplierAndReturnId")
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' The unit name fills both the name and the abbreviation, and the id is read back as the
    ''' highest InventoryUnitId.
    ''' </summary>
    Public Shared Async Function InsertInventoryUnitAndReturnId(ByVal unitName As String) As Task(Of Int32)
        Try
            Dim sql As String = "Insert Into InventoryUnits (InventoryUnit, InventoryUnitAbbreviation) Values (@InventoryUnit, @InventoryUnitAbbreviation)"
            Await ExecuteNonQueryWithParametersAsync(sql,
                New SqlClient.SqlParameter("@InventoryUnit", If(unitName, String.Empty)),
                New SqlClient.SqlParameter("@InventoryUnitAbbreviation", If(unitName, String.Empty)))
            sql = "Select Top 1 InventoryUnitId From InventoryUnits Order By InventoryUnitId Desc"
            Dim cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            cn.Open()
            Dim cmd As New SqlClient.SqlCommand(sql, cn)
            Dim rdr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
            Dim inventoryUnitId As Integer = 0
            With rdr
                Do While Await .ReadAsync
                    inventoryUnitId = IntOrDefault(!InventoryUnitId, 0)
                Loop
            End With
            cmd.Dispose()
            rdr.Close()
            cn.Close()
            cn.Dispose()
            Return inventoryUnitId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "InsertInventoryUnitAndReturnId")
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Opens a fresh connection for each call and disposes it through Using. Exceptions are not
    ''' caught here; they reach the calling method's Catch block, which logs them.
    ''' </summary>
    Private Shared Async Function ExecuteNonQueryWithParametersAsync(ByVal sql As String, ParamArray parameters() As SqlClient.SqlParameter) As Task
        Using cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            Await cn.OpenAsync()
            Using cmd As New SqlClient.SqlCommand(sql, cn)
                cmd.Parameters.AddRange(parameters)
                Await cmd.ExecuteNonQueryAsync()
            End Using
        End Using
    End Function
End Class
End Namespace
