' Copies every inventory assignment of one menu item to another, keeping each row's quantity and
' inventory. The item type that is filtered on and written is 1, or 2 when IsBarMenu is set, so
' bar and normal assignments never mix. Rows are read with a data reader, and each one is inserted
' in turn through mAdo.SqlExecuteAsync while the reader is still open. The result is True on
' success, or False after the exception is logged.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports SettingsHelpers

Partial Public Class OrderEntry
    ''' <summary>
    ''' Copies inventory
    ''' ItemTypeId = 1 is used for normal items
    ''' ItemTypeId = 2 is used for bar menu items
    ''' </summary>
    ''' <param name="ExistingItemId"></param>
    ''' <param name="NewItemId"></param>
    ''' <returns></returns>
    Public Shared Async Function CopyInventory(ExistingItemId As Integer, NewItemId As Integer, IsBarMenu As Boolean) As Task(Of Boolean)
        Try

            Dim SelectCommand As String = ""
            SelectCommand = "Select Quantity, InventoryId From InventoryItemAssignments Where ItemTypeId = 1 And ItemId = " & ExistingItemId

            ' With IsBarMenu set and ExistingItemId 15, the query becomes a filter on ItemTypeId =
            ' 2 And ItemId = 15.
            If IsBarMenu Then
                'replace "ItemTypeId = 1" with "ItemTypeId = 2
                SelectCommand = SelectCommand.Replace("ItemTypeId = 1", "ItemTypeId = 2")
            End If

            Using oCn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString())
                oCn.Open()

                Dim oCm As New SqlCommand(SelectCommand, oCn)
                Using oRd As SqlDataReader = Await oCm.ExecuteReaderAsync

                    While Await oRd.ReadAsync

                        ' Str writes a period as the decimal separator whatever the culture, so a
                        ' quantity of 1.5 goes into the SQL as " 1.5".
                        Dim InventoryQuantity As String = Str(oRd.Item("Quantity"))

                        Dim InsertCommand As String = "Insert Into InventoryItemAssignments (ItemTypeId, ItemId, Quantity, InventoryId) " & _
                            "Values (" & If(IsBarMenu, 2, 1).ToString & ", " & NewItemId.ToString & ", " & InventoryQuantity & ", " & oRd.Item("InventoryId").ToString & ")"

                        Await mAdo.SqlExecuteAsync(InsertCommand)

                    End While

                    oCm.Dispose()

                    oRd.Close()
                    oCn.Close()
                    oCn.Dispose()
                End Using
            End Using

            Return True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

End Class
