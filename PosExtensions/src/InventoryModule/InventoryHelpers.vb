' Shared helpers that delete one inventory-received or inventory-usage row by id, and read aisles,
' categories and item assignments into typed lists. Deletes go through mAdo.SqlExecuteAsync. Reads
' open their own SqlConnection from the configured connection string and stream rows with an async
' reader. Each column is mapped through the DbHelpers OrDefault functions. Every method catches
' exceptions, logs them with WriteErrorLog under the method's name, and returns a failure value
' instead of throwing.
Imports System.Data.SqlClient
Imports SettingsHelpers.ErrorLog
Imports LormeTia
Imports PosExtensions.Common
Imports PosExtensions.Common.DbHelpers

Namespace InventoryModule
Partial Public Class InventoryHelpers

#Region "Shared Inventory Code"

    ''' <summary>
    ''' The execute call's result is not inspected, so True means only that no exception reached
    ''' this method, not that a matching row existed.
    ''' </summary>
    Public Shared Async Function DeleteInventoryReceived(ByVal inventoryReceivedId As Integer) As Task(Of Boolean)
        Try
            Dim sql As String = "Delete From InventoryReceived Where InventoryReceivedId = " & inventoryReceivedId

            Await mAdo.SqlExecuteAsync(sql)

            Return True

        Catch ex As Exception
            ' The caller sees only False; the exception detail goes solely to the error log.
            WriteErrorLog(ex, "DeleteInventoryReceived")
            Return False
        End Try
    End Function

    Public Shared Async Function DeleteInventoryUsage(ByVal inventoryUsageId As Integer) As Task(Of Boolean)
        Try
            Dim sql As String = "Delete From InventoryUsage Where InventoryUsageID = " & inventoryUsageId.ToString

            Await mAdo.SqlExecuteAsync(sql)

            Return True

        Catch ex As Exception
            WriteErrorLog(ex, "DeleteInventoryUsage")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns every aisle ordered by AisleName, including disabled and back-room ones, so any
    ''' filtering on Disable or BackRoom is up to the caller.
    ''' </summary>
    Public Shared Async Function GetInventoryAislesList() As Task(Of IEnumerable(Of InventoryAisle))
        Try
            Dim returnRows As New List(Of InventoryAisle)
            Dim sql As String = "Select * From InventoryAisles Order By AisleName"

            Dim cn1 = New SqlConnection(SettingsHelpers.ConnectionString.ConnString())
            cn1.Open()

            Dim cm1 = New SqlCommand(sql, cn1)
            Dim dr1 As SqlDataReader = Await cm1.ExecuteReaderAsync()

            ' Each row read becomes one new InventoryAisle, so an empty table yields an empty list
            ' rather than Nothing.
            While Await dr1.ReadAsync()
                Dim row As New InventoryAisle
                row.AisleId = IntOrDefault(dr1("AisleId"))
                row.AisleName = StringOrDefault(dr1("AisleName"))
                row.Disable = BoolOrDefault(dr1("Disable"))
                row.BackRoom = BoolOrDefault(dr1("BackRoom"))
                row.SortOrder = IntOrDefault(dr1("SortOrder"))

                returnRows.Add(row)
            End While

            cm1.Dispose()
            dr1.Close()

            cn1.Close()
            cn1.Dispose()

            Return returnRows

        Catch ex As Exception
            WriteErrorLog(ex, "GetInventoryAislesList")
            ' Failure returns Nothing here, unlike the empty list from an empty table, so callers
            ' must check for Nothing before enumerating.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns all categories ordered by name, disabled ones included, with Markup read as a
    ''' Double.
    ''' </summary>
    Public Shared Async Function GetInventoryCategoriesList() As Task(Of IEnumerable(Of InventoryCategory))
        Try
            Dim returnRows As New List(Of InventoryCategory)
            Dim sql As String = "Select * From InventoryCategories Order By InventoryCategory"

            Dim cn1 = New SqlConnection(SettingsHelpers.ConnectionString.ConnString())
            cn1.Open()

            Dim cm1 = New SqlCommand(sql, cn1)
            Dim dr1 As SqlDataReader = Await cm1.ExecuteReaderAsync()

            While Await dr1.ReadAsync()
                Dim row As New InventoryCategory
                row.InventoryCategoryId = IntOrDefault(dr1("InventoryCategoryId"))
                ' The InventoryCategory column is stored in the InventoryCategory1 property.
                row.InventoryCategory1 = StringOrDefault(dr1("InventoryCategory"))
                row.Markup = DoubleOrDefault(dr1("Markup"))
                row.Disable = BoolOrDefault(dr1("Disable"))
                returnRows.Add(row)
            End While

            cm1.Dispose()
            dr1.Close()

            cn1.Close()
            cn1.Dispose()

            Return returnRows

        Catch ex As Exception
            WriteErrorLog(ex, "GetInventoryCategoriesList")
            ' As with aisles, Nothing marks failure while an empty list means no categories.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the assignments for one inventory id, ordered by ItemTypeId and then ItemId; for
    ''' example, rows with type 2 item 5, type 1 item 9 and type 1 item 3 come back as (1,3), (1,9),
    ''' (2,5).
    ''' </summary>
    Public Shared Async Function GetInventoryItemAssignments(ByVal inventoryId As Integer) As Task(Of IEnumerable(Of InventoryItemAssignment))
        Try
            Dim returnRows As New List(Of InventoryItemAssignment)
            Dim sql As String

            sql = "Select MenuRecipeId, ItemTypeId, ItemId, Quantity From InventoryItemAssignments Where InventoryId = " & inventoryId &
                " Order By ItemTypeId, ItemId"

            Dim cn1 = New SqlConnection(SettingsHelpers.ConnectionString.ConnString())
            cn1.Open()

            Dim cm1 = New SqlCommand(sql, cn1)
            Dim dr1 As SqlDataReader = Await cm1.ExecuteReaderAsync()

            While Await dr1.ReadAsync()
                Dim row As New InventoryItemAssignment
                ' InventoryId is not in the select list, so it is copied from the argument; the
                ' Where clause guarantees every row belongs to that id.
                row.InventoryId = inventoryId
                row.MenuRecipeId = PosExtensions.Common.DbHelpers.IntOrDefault(dr1("MenuRecipeId"))
                row.ItemId = DbHelpers.IntOrDefault(dr1("ItemId"))
                row.MenuRecipeId = PosExtensions.Common.DbHelpers.IntOrDefault(dr1("MenuRecipeId"))
                row.ItemTypeId = DbHelpers.IntOrDefault(dr1("ItemTypeId"))
                row.Quantity = DbHelpers.DoubleOrDefault(dr1("Quantity"))

                returnRows.Add(row)
            End While

            cm1.Dispose()
            dr1.Close()

            cn1.Close()
            cn1.Dispose()

            Return returnRows

        Catch ex As Exception
            WriteErrorLog(ex, "GetInventoryItemAssignments")
            ' Unlike the other readers, failure returns an empty list, so a caller cannot tell a
            ' failed read from an inventory item with no assignments except through the log.
            Return New List(Of InventoryItemAssignment)
        End Try
    End Function

#End Region

End Class
End Namespace
