' Brings the database schema up to the version this program expects, with helpers that add or drop
' columns. DatabaseUpdate reads the stored version and stops if it is unreadable, too old or newer
' than this build. It runs the older upgrade path only when a registry flag allows it, then runs
' the staged concurrency checks in order before cleaning up settings. Each method catches its own
' exceptions and writes them to the error log instead of throwing.
Imports Welsanex9.Models
Imports SettingsHelpers
Imports PosExtensionsShared.Database.DB
Imports PosExtensionsShared.MISC
Imports PosExtensions.Database.Concurrency

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Public Async Function DropColumn(tableName As String, columnName As String) As Task
        Try
            ' Constraints on the column are removed first, since a column still bound to a default
            ' constraint cannot be dropped.
            Await DropConstraint(tableName, columnName)
            Await mAdo.SqlExecuteAsync("Alter Table " & tableName & " Drop Column " & columnName)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(DropColumn))
        End Try
    End Function

    Private Async Function AddOrderTypeRewardsPromptField() As Task
        Try

            Await AddBooleanField("OrderTypes", "RewardsPrompt")
            ' Existing rows get an explicit 0, so the prompt starts off for every order type.
            Await mAdo.SqlExecuteAsync("Update OrderTypes Set RewardsPrompt = 0")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(AddOrderTypeRewardsPromptField))
        End Try
    End Function

    Public Async Function DropField(tableName As String, columnName As String) As Task(Of Boolean)
        Try
        ' The existence check makes repeated calls harmless. The result is True whether or not a
        ' column was dropped, and False only when an error was logged.
        If Await DatabaseHelpers.ColumnExists(tableName, columnName) Then
                Await mAdo.SqlExecuteAsync("ALTER TABLE " & tableName.ToString & " DROP COLUMN " & columnName)
        End If
            Return True
        Catch ex As Exception
        ErrorLog.WriteErrorLog(ex, NameOf(DropField))
            Return False
        End Try
    End Function


    Public Async Function DatabaseUpdate() As Task(Of Boolean)
        Try
            ' This is the highest schema version this build handles. For example, a stored version
            ' of 365 fails the check below and shows the outdated alert.
            Dim currentVersion As Integer = 364
            Dim databaseVersion As Integer
            Dim versionCheck = Await GetDatabaseVersion()
            If versionCheck <= 0 Then Return False
            ' Versions 1 to 64 stop here. Versions 65 to 162 continue only when the
            ' UpgradeVersion7 registry value is "1".
            If versionCheck < 65 AndAlso versionCheck <> 0 Then
                RunVersion7FirstMessage()
                Return False
            End If

            If versionCheck < 163 AndAlso versionCheck <> 0 Then
                If RegistryHelpers.RegRead("GeneralSettings\Version9", "UpgradeVersion7") = "1" Then
                    Await DatabaseUpdate7(currentVersion, versionCheck)
                Else
                    ContactSupportForUpgradeInstructions()
                    Return False
                End If


            End If

            databaseVersion = versionCheck
            If databaseVersion > currentVersion Then
                OutdatedVersionAlert(databaseVersion, currentVersion)
                Return False
            End If
            ' The stages run in ascending order. Only this first stage can abort the update,
            ' because the later ones are awaited without checking a result.
            If Not Await CheckDatabaseConcurrencyUpTo251(versionCheck) Then Return False
            Await CheckDatabaseConcurrencyVersion8(versionCheck)
            Await CheckDatabaseConcurrency(versionCheck)
            Await LocationSettingsUpdate.DoLocationSettingsCheck()
            Await DeleteUnusedSettings()
            Await DatabaseHelpers.SetIdentityTraceFlag()
            Return True
        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex, NameOf(DatabaseUpdate))
            Return False
        End Try
    End Function

    Private Async Function AddAllowBarTabOverridePermission() As Task
        Try
            Await AddBooleanField("Permissions", "AllowBarTabOverride")
            ' New rows default to 0, while existing rows are set to 1 so current permission sets
            ' keep the override.
            Await AddIntegerFieldDefaultValue("Permissions", "AllowBarTabOverride", 0)
            Await mAdo.SqlExecuteAsync("Update Permissions Set AllowBarTabOverride=1")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(AddAllowBarTabOverridePermission))
        End Try
    End Function

End Class
End Namespace
