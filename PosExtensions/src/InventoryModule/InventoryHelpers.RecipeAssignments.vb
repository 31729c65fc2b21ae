' Reads and writes the inventory tables in SQL Server. It loads the inventory assignments of a
' menu item and inserts aisles, categories and item assignments. Each method builds its own SQL
' text, catches every exception, logs it through ErrorLog and returns a failure value (Nothing, 0
' or False) instead of throwing. The two methods that return an id send the INSERT and a SELECT of
' SCOPE_IDENTITY as one batch on one command, so the id they read comes from that insert.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports PosExtensions.Products
Imports GoogleApi.Entities.Maps.Common
Imports GoogleApi.Entities.Maps.Geocoding.Address.Request
Imports GoogleApi
Imports Microsoft.VisualBasic
Imports SharedPosData

Namespace InventoryModule

Partial Public Class InventoryHelpers

    ''' <summary>
    ''' Returns one InventoryItemAssignment for each assignment row that matches both the item type
    ''' and the item id. No match gives an empty list, but any exception gives Nothing, so callers
    ''' must handle both results.
    ''' </summary>
    Public Shared Async Function GetMenuItemRecipe(itemTypeId As Integer, itemId As Integer) As Task(Of IEnumerable(Of InventoryItemAssignment))
        Try
            Dim recs As List(Of InventoryItemAssignment) = New List(Of InventoryItemAssignment)

            Dim sql As String
            sql = "SELECT Inventory.ItemName, Inventory.InventoryId, InventoryItemAssignments.Quantity, InventoryUnits.InventoryUnitAbbreviation, "
            sql &= "InventoryItemAssignments.ItemTypeId, InventoryItemAssignments.ItemId, InventoryItemAssignments.MenuRecipeId, Inventory.CaseCost, Inventory.ItemsPerPack, Inventory.PacksPerCase "
            ' The inner joins drop any assignment whose inventory item is missing or whose item
            ' has no matching unit row, so such assignments never appear in the result.
            sql &= "FROM InventoryUnits INNER JOIN (Inventory INNER JOIN InventoryItemAssignments ON Inventory.InventoryId = InventoryItemAssignments.InventoryId) ON "
            sql &= "InventoryUnits.InventoryUnitId = Inventory.InventoryUnitId "
            ' The integer ids are joined straight into the text; for example, itemTypeId 2 and
            ' itemId 15 give "ItemTypeId)= 2" and "ItemId)=15".
            sql &= "WHERE (((InventoryItemAssignments.ItemTypeId)= " & itemTypeId.ToString & ") AND ((InventoryItemAssignments.ItemId)=" & itemId.ToString & "))"

            Using conn As SqlConnection = New SqlConnection(ConnectionString.ConnString)
                conn.Open()

                Dim comm As SqlCommand = New SqlCommand(sql, conn)
                Using reader As SqlDataReader = Await comm.ExecuteReaderAsync


                    Do While Await reader.ReadAsync
                        Dim rec As New InventoryItemAssignment
                        ' Only these five columns are copied into each record, although the query
                        ' selects more.
                        rec.MenuRecipeId = DbHelpers.IntOrDefault(reader("MenuRecipeId"))
                        rec.ItemTypeId = DbHelpers.IntOrDefault(reader("ItemTypeId"))
                        rec.ItemId = DbHelpers.IntOrDefault(reader("ItemId"))
                        rec.InventoryId = DbHelpers.IntOrDefault(reader("InventoryId"))
                        rec.Quantity = DbHelpers.DoubleOrDefault(reader("Quantity"))
                        recs.Add(rec)
                    Loop

                    comm.Dispose()
                    reader.Close()
                    conn.Close()
                    conn.Dispose()
                End Using
            End Using

            Return recs
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function InsertInventoryAisleAndReturnId(aisleName As String) As Task(Of Integer)
        Try
            ' A new aisle starts with Disable 0, BackRoom 0 and SortOrder 1. The name goes through
            ' CleanSql and is written as an N'...' Unicode literal.
            Dim query As String = "Insert Into InventoryAisles (AisleName, Disable, BackRoom, SortOrder) Values (N'" & DatabaseRoutines.CleanSql(aisleName) & "', 0, 0, 1)"
            ' SCOPE_IDENTITY returns a numeric value, so it is cast to int to match the Integer
            ' result. Because it is limited to this batch's scope, inserts on other connections do
            ' not change it.
            query &= "; Select CAST(SCOPE_IDENTITY() AS int) AS AisleId"
            Dim newAisleId As Integer
            ' Reads the identity value created by this insert. If no row comes back, the result
            ' stays 0, the same as the failure value.
            Using conn As SqlConnection = New SqlConnection(ConnectionString.ConnString)
                conn.Open()

                Dim comm As SqlCommand = New SqlCommand(query, conn)
                Dim reader As SqlDataReader = Await comm.ExecuteReaderAsync
                Do While Await reader.ReadAsync
                    newAisleId = reader("AisleId")
                Loop
                comm.Dispose()
                reader.Close()
                conn.Close()
                conn.Dispose()
            End Using

            Return newAisleId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function InsertInventoryAssignment(itemTypeId As Integer, menuItemId As Integer, inventoryItemId As Integer, quantity As Double) As Task(Of Boolean)
        Try
            Dim query As String = "Insert Into InventoryItemAssignments (ItemTypeId, ItemId, Quantity, InventoryId) " &
                                  "Values (" & itemTypeId.ToString & ", " & menuItemId.ToString & ", " & Str(quantity) & ", " & inventoryItemId.ToString & ")"
            ' True only means this call finished without an exception. The number of rows affected
            ' is not checked.
            Await mAdo.SqlExecuteAsync(query)
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function InsertInventoryCategoryAndReturnId(categoryName As String) As Task(Of Integer)
        Try
            ' A new category gets a fixed Markup of 4 and Disable 0.
            Dim query As String = "Insert Into InventoryCategories (InventoryCategory, Markup, Disable) Values (N'" & DatabaseRoutines.CleanSql(categoryName) & "', 4, 0)"
            ' This uses the same batched identity read as the aisle insert, with the result column
            ' named InventoryCategoryId.
            query &= "; Select CAST(SCOPE_IDENTITY() AS int) AS InventoryCategoryId"
            Dim newCategoryId As Integer
            ' Reads the identity value created by this insert. An empty result leaves 0, which
            ' callers cannot tell apart from failure.
            Using conn As SqlConnection = New SqlConnection(ConnectionString.ConnString)
                conn.Open()

                Dim comm As SqlCommand = New SqlCommand(query, conn)
                Dim reader As SqlDataReader = Await comm.ExecuteReaderAsync
                Do While Await reader.ReadAsync
                    newCategoryId = reader("InventoryCategoryId")
                Loop
                comm.Dispose()
                reader.Close()
                conn.Close()
                conn.Dispose()
            End Using

            Return newCategoryId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An exception returns 0, the same value as an empty identity result.
            Return 0
        End Try
    End Function

End Class

End Namespace
