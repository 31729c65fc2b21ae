' Brings the schema up to date for revenue centers: it creates and seeds a lookup table, then adds
' a RevenueCenterId integer column to five menu and ticket tables. Each step is guarded by an
' existence check, so repeated runs skip work already done. A second method drops a table whose
' name passes a pattern check. Failures are written to the error log rather than thrown.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Threading.Tasks
Imports SettingsHelpers
Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

	Public Async Function AddRevenueCenterFields() As Task
		Try
			' With the default IDENTITY seed, the four inserts give FOOD id 1 and LIQUOR id 2 on a
			' fresh table, and the backfills below rely on those ids.
			If Not Await TableExists("RevenueCenters") Then
				Await SqlExecuteAsync(
					"CREATE TABLE RevenueCenters(RevenueCenterId INT IDENTITY Primary Key, RevenueCenter NVarChar(50))")

				Await SqlExecuteAsync("Insert Into RevenueCenters (RevenueCenter) Values('FOOD')")

				Await SqlExecuteAsync("Insert Into RevenueCenters (RevenueCenter) Values('LIQUOR')")

				Await SqlExecuteAsync("Insert Into RevenueCenters (RevenueCenter) Values('BEER AND WINE')")

				Await SqlExecuteAsync("Insert Into RevenueCenters (RevenueCenter) Values('DESSERTS')")
			End If

			If Not Await ColumnExists("RegularMenu", "RevenueCenterId") Then

				Await AddIntegerField("RegularMenu", "RevenueCenterId")
				Await AddIntegerFieldDefaultValue("RegularMenu", "RevenueCenterId", 0)

				' Existing rows are backfilled explicitly after the column is added, so regular
				' menu rows map to id 1.
				Await SqlExecuteAsync("Update RegularMenu Set RevenueCenterId = 1")
			End If

			If Not Await ColumnExists("BarMenu", "RevenueCenterId") Then

				Await AddIntegerField("BarMenu", "RevenueCenterId")
				Await AddIntegerFieldDefaultValue("BarMenu", "RevenueCenterId", 0)

				Await SqlExecuteAsync("Update BarMenu Set RevenueCenterId = 2")
			End If

			If Not Await ColumnExists("Optionals", "RevenueCenterId") Then

				Await AddIntegerField("Optionals", "RevenueCenterId")
				Await AddIntegerFieldDefaultValue("Optionals", "RevenueCenterId", 0)

				Await SqlExecuteAsync("Update Optionals Set RevenueCenterId = 1")
			End If

			If Not Await ColumnExists("BarOptionals", "RevenueCenterId") Then

				Await AddIntegerField("BarOptionals", "RevenueCenterId")
				Await AddIntegerFieldDefaultValue("BarOptionals", "RevenueCenterId", 0)

				Await SqlExecuteAsync("Update BarOptionals Set RevenueCenterId = 2")
			End If

			If Not Await ColumnExists("TicketDetails", "RevenueCenterId") Then

				Await AddIntegerField("TicketDetails", "RevenueCenterId")
				Await AddIntegerFieldDefaultValue("TicketDetails", "RevenueCenterId", 0)

				' Ticket details get 0, which matches no seeded revenue center id because the
				' identity starts at 1.
				Await SqlExecuteAsync("Update TicketDetails Set RevenueCenterId = 0")

			End If


		Catch ex As Exception
			' An exception ends the remaining steps and is only logged.
			ErrorLog.WriteErrorLog(ex)
		End Try
	End Function

	Public Async Function DropTable(tableName As String) As Task
		Try
			' Only names made of word characters, dots and square brackets pass. For example,
			' dbo.[Old] is dropped, but a name containing a space returns without dropping
			' anything.
			If Not Regex.IsMatch(tableName, "^[\w\.\[\]]+$") Then Exit Function
			Await SqlExecuteAsync("DROP TABLE " & tableName.ToString)
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
		End Try
	End Function

End Class
End Namespace
