' Adds schema changes to the partial DatabaseVersionCheck class, run as async steps through mAdo.
' AddSettingsHelpIdField adds an integer HelpID field set to 0 on five LocationSettings tables,
' drops SettingValueLanguage2 from three of them, and swaps apostrophes in Description for
' backticks. AddSqlScriptsTable creates the SqlScripts table and stores one sample script. Both
' methods log any exception instead of rethrowing it, so the first failing step skips every step
' after it.
Imports System.ComponentModel.DataAnnotations
Imports PosExtensions.Database.Serialize
Imports PosExtensions.Database.Concurrency
Imports PosExtensions.Database.Days
Imports PosExtensions.Database.Shifts


Imports System.Text.Json
Imports PosExtensions.Products
Imports PosExtensions.Security

Namespace Database.Concurrency


    Partial Public Class DatabaseVersionCheck

        Private Async Function AddSettingsHelpIdField() As Task
            Try
                Await AddIntegerField("LocationSettingsBoolean", "HelpID")
                Await AddIntegerFieldDefaultValue("LocationSettingsBoolean", "HelpID", 0)
                ' Sets every existing row to 0, so rows that were there before the field was added
                ' match the default given to new rows.
                Await mAdo.SqlExecuteAsync("Update LocationSettingsBoolean Set HelpID = 0")

                Await AddIntegerField("LocationSettingsStrings", "HelpID")
                Await AddIntegerFieldDefaultValue("LocationSettingsStrings", "HelpID", 0)
                Await mAdo.SqlExecuteAsync("Update LocationSettingsStrings Set HelpID = 0")

                Await AddIntegerField("LocationSettingsDate", "HelpID")
                Await AddIntegerFieldDefaultValue("LocationSettingsDate", "HelpID", 0)
                Await mAdo.SqlExecuteAsync("Update LocationSettingsDate Set HelpID = 0")

                Await AddIntegerField("LocationSettingsTime", "HelpID")
                Await AddIntegerFieldDefaultValue("LocationSettingsTime", "HelpID", 0)
                Await mAdo.SqlExecuteAsync("Update LocationSettingsTime Set HelpID = 0")

                Await AddIntegerField("LocationSettingsNumeric", "HelpID")
                Await AddIntegerFieldDefaultValue("LocationSettingsNumeric", "HelpID", 0)
                Await mAdo.SqlExecuteAsync("Update LocationSettingsNumeric Set HelpID = 0")

                ' LocationSettingsDate and LocationSettingsTime are not touched by these drops.
                Await DropField("LocationSettingsBoolean", "SettingValueLanguage2")
                Await DropField("LocationSettingsNumeric", "SettingValueLanguage2")
                Await DropField("LocationSettingsStrings", "SettingValueLanguage2")
                ' In the SQL literal, '''' is one apostrophe, and LIKE '%''%' limits the update to
                ' descriptions that contain one; for example, Don't print becomes Don`t print.
                Await mAdo.SqlExecuteAsync("UPDATE LocationSettingsBoolean SET Description = replace(Description, '''', '`') WHERE Description LIKE '%''%'")
                Await mAdo.SqlExecuteAsync("UPDATE LocationSettingsStrings SET Description = replace(Description, '''', '`') WHERE Description LIKE '%''%'")
                Await mAdo.SqlExecuteAsync("UPDATE LocationSettingsDate SET Description = replace(Description, '''', '`') WHERE Description LIKE '%''%'")
                Await mAdo.SqlExecuteAsync("UPDATE LocationSettingsTime SET Description = replace(Description, '''', '`') WHERE Description LIKE '%''%'")
                Await mAdo.SqlExecuteAsync("UPDATE LocationSettingsNumeric SET Description = replace(Description, '''', '`') WHERE Description LIKE '%''%'")
            Catch ex As Exception
                ' Only logs the error, so the caller carries on as if the step had succeeded.
                Global.SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(AddSettingsHelpIdField))
            End Try
        End Function

        Private Async Function AddSqlScriptsTable() As Task
            Try
                ' IsCallCenter chooses which registry section holds the SQL Server database name.
                Dim dbName = SettingsHelpers.RegistryHelpers.RegRead(If(Global.SettingsHelpers.StartupParameters.IsCallCenter, "CallCenter", "Database"), "SqlServerDatabaseName")
                Dim sql = "/*" & vbCrLf
                sql &= "Formatting for Sql files is applied..." & vbCrLf &
                       "comments appear in green." & vbCrLf &
                vbCrLf
                sql &= "Back up the database before running an Sql Query." & vbCrLf
                sql &= "*/" & vbCrLf & vbCrLf
                sql &= "USE [" & dbName.Replace("'", "") & "] -- Specify the database." & vbCrLf & vbCrLf
                sql &= "/*This query will capitalize all regular menu items and add 0.00 to the current price*/" & vbCrLf
                sql &= "UPDATE RegularMenu SET ItemName = UPPER(ItemName), Price = Price + 0" & vbCrLf
                ' GO is a batch separator read by SQL tools, not a T-SQL statement; the script is
                ' only stored here, never executed.
                sql &= "GO" & vbCrLf
                sql &= "" & vbCrLf
                sql &= "/*This query will clear the employee actions log*/" & vbCrLf
                sql &= "TRUNCATE TABLE EmployeeActionsLog" & vbCrLf
                sql &= "GO" & vbCrLf
                sql &= "" & vbCrLf
                sql &= "" & vbCrLf

                ' If SqlScripts already exists this statement throws, so the insert below is
                ' skipped and only the error is logged.
                Await mAdo.SqlExecuteAsync("Create Table SqlScripts (SqlScriptID INT IDENTITY PRIMARY KEY, Script NVarChar(Max), Name NVarChar(100))")
                ' The script text itself holds no apostrophes, so concatenating it into the quoted
                ' value keeps the statement well formed.
                Await mAdo.SqlExecuteAsync("Insert Into SqlScripts (Script, Name) Values ('" & sql & "', 'Capitalize and Zero Price Menu Items')")
            Catch ex As Exception
                Global.SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(AddSqlScriptsTable))
            End Try
        End Function

    End Class

End Namespace
