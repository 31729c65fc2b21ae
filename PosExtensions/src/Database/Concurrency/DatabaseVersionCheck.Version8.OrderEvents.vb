' Sets up the database for order events and synchronization: one method rebuilds a fixed lookup
' table that pairs each order status number with a description and a display color, and the other
' adds RowGuid, IsSynced and StoreId columns to the database's tables. Both methods log any
' exception and swallow it, so callers always see a task that completed normally.
Imports SettingsHelpers
Imports PosExtensions.ModelExtensions

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck


	''' <summary>
	''' Each call leaves exactly 17 rows, for status numbers 0 through 16, whatever the table held
	''' before. Truncate in SQL Server also resets the identity, so Id restarts at 1 and status 0
	''' ends up with Id 1.
	''' </summary>
	Private Async Function OrderEventDefinitionsTable() As Task
		Try
			If Not await TableExists("OrderEventDefinitions") Then
				' The table is created with the same three sync columns that
				' InsertEnterpriseFields adds to tables.
				await mAdo.SqlExecuteAsync("Create Table OrderEventDefinitions(Id Int Identity Primary Key, OrderStatusId Int, Description NVarChar(50), Color NVarChar(50), RowGuid UniqueIdentifier Not Null Default NewId(), IsSynced Bit Default 0, StoreId NVarChar(36))")
			End If
			await mAdo.SqlExecuteAsync("Truncate Table OrderEventDefinitions")
			' Only OrderStatusId, Description and Color are supplied, so each row gets a new
			' RowGuid from NewId(), IsSynced 0 and a null StoreId.
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (0, 'New Order', 'DarkBlue')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (1, 'Recalled', 'DarkSlateGray')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (2, 'Voided', 'Red')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (3, 'Split', 'DimGray')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (4, 'Combined', 'DarkOrchid')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (5, 'Transferred', 'DarkSlateBlue')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (6, 'Driver Sent Out', 'DarkMagenta')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (7, 'Driver Returned', 'DarkOliveGreen')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (8, 'Comped', 'DarkOrange')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (9, 'Hold', 'Coral')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (10, 'Settled', 'DarkGreen')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (11, 'Drawer Reset', 'SaddleBrown')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (12, 'Archived', 'OliveDrab')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (13, 'Scheduled', 'DarkGoldenrod')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (14, 'Age Verfied', 'Olive')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (15, 'Open Bar Tab', 'IndianRed')")
			await mAdo.SqlExecuteAsync("Insert Into OrderEventDefinitions (OrderStatusId, Description, Color) Values (16, 'Settled Bar Tab', 'DarkKhaki')")

		Catch ex As Exception
			' A failure partway through the inserts is only logged, so the table can be left with
			' just some of its rows.
			ErrorLog.WriteErrorLog(ex)
		End Try

	End Function

	Private Async Function InsertEnterpriseFields() As Task
		Try
			' The three columns are added table by table, in the order DatabaseTables returns the
			' tables.
			For Each td In Await DatabaseHelpers.DatabaseTables()
				Await DatabaseHelpers.AddUniqueIdentifierColumn(td, "RowGuid")
				Await DatabaseHelpers.AddBitColumn(td, "IsSynced", False)
				Await DatabaseHelpers.AddVarCharColumn(td, "StoreId", 36)
			Next
		Catch ex As Exception
			' An exception on one table ends the loop, so later tables get no columns on this
			' call.
			ErrorLog.WriteErrorLog(ex)
		End Try
	End Function

End Class
End Namespace
