' Two shared async lookups read inventory data: one loads every inventory item through the app's
' database context, sorted by item name, and the other runs a grouped SQL query that totals
' remaining quantity per item id. Each opens and disposes its own context or connection, so no
' state is shared. Both log any exception and return Nothing, so callers must check for Nothing.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Namespace InventoryModule
Partial Public Class InventoryHelpers


    Public Shared Async Function GetInventoryList() As Task(Of IEnumerable(Of Inventory))

        Try

            Using db As New AppDBContext
                ' The query is turned into a List inside the Using block, so the result stays
                ' usable after the context is disposed.
                Dim inventoryList = New List(Of Inventory)(From x In db.InventoryItems Order By x.ItemName Ascending)
                Return inventoryList
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetInventoryList", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Inventory\InventoryHelpers.vb", 345)
            Return Nothing
        End Try

    End Function

    Public Shared Async Function GetInventoryQuantityRemaining() As Task(Of List(Of IntegerDoubleValuePair))
        Dim inventories As List(Of IntegerDoubleValuePair)

        Try

            inventories = New List(Of IntegerDoubleValuePair)
            ' Only items that have received rows get a pair; for example, rows with 5 and 3
            ' remaining for item 7 give one pair (7, 8).
            Dim sql As String = "Select InventoryItemId, " _
                                & "SUM(QtyRemaining) AS SumQtyRemaining " _
                                & "From InventoryReceived " _
                                & "Group By InventoryItemId " _
                                & "Order By InventoryItemId"

            Using con As New SqlConnection(ConnectionString.ConnString(False))
                Await con.OpenAsync()
                Using command As New SqlCommand(sql, con)
                    Using dr As SqlDataReader = Await command.ExecuteReaderAsync()

                        If dr IsNot Nothing Then
                            While Await dr.ReadAsync
                                ' Both columns are read through helpers with 0 passed as the
                                ' default value.
                                Dim inventoryItemId As Integer = IntOrDefault(dr("InventoryItemId"), 0)
                                Dim sumQtyReceived As Double = DoubleOrDefault(dr("SumQtyRemaining"), 0)
                                inventories.Add(New IntegerDoubleValuePair() With {.IntegerValue = inventoryItemId, .DoubleValue = sumQtyReceived})
                            End While
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetInventoryQuantityRemaining", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Inventory\InventoryHelpers.vb", 373)
            Return Nothing
        End Try

        Return inventories

    End Function


End Class
End Namespace
