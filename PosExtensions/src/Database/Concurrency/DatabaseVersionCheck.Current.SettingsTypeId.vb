' Renames the LocationSettingsTypes key column to Id, then adds an integer LocationSettingsTypeId
' column filled with each row's Id, after first dropping constraints on the five typed settings
' tables.
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

	Private Async Function AddLocationSettingsTypesIdField() As Task

		Try

			Await DropConstraintsOnTable("LocationSettingsBoolean")

			Await DropConstraintsOnTable("LocationSettingsDate")

			Await DropConstraintsOnTable("LocationSettingsNumeric")

			Await DropConstraintsOnTable("LocationSettingsStrings")

			Await DropConstraintsOnTable("LocationSettingsTime")

			' Renaming only when Id is absent keeps a rerun from failing here.
			If Not Await DatabaseHelpers.ColumnExists("LocationSettingsTypes", "Id") Then
				Await RenameColumn("LocationSettingsTypes", "LocationSettingsTypeId", "Id")
			End If

			Await AddIntegerField("LocationSettingsTypes", "LocationSettingsTypeId")

			Await mAdo.SqlExecuteAsync("Update LocationSettingsTypes Set LocationSettingsTypeId = Id")

		Catch ex As Exception
			' Errors are logged and swallowed, so the caller continues even if a step failed.
			ErrorLog.WriteErrorLog(ex)
		End Try
	End Function

End Class
End Namespace
