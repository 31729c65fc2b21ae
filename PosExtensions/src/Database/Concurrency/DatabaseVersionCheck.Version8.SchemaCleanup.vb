' Performs one-off schema and settings cleanup as private async members of DatabaseVersionCheck:
' inserting a settings type row, deleting setting rows, dropping columns, a table, an index and
' constraints, and changing a column type. Each method awaits its SQL helpers in order inside a
' Try block, so a failure skips that method's remaining steps, goes to WriteErrorLog, and is not
' rethrown.
Imports System.Threading.Tasks
Imports SettingsHelpers.ErrorLog
Imports PosExtensions.Sql.mAdo
Imports PosExtensions.Database.Concurrency

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddMobileAppsLocationSettingsType() As Task
        Try
            ' The id 56 is fixed and there is no existence check before the insert.
            Await SqlExecuteAsync("Insert Into LocationSettingsTypes(LocationSettingsTypeId, SettingTypeDesc, ParentCategoryId, IsSynced) " &
                                  "Values(56, 'Mobile Apps', 0, 0)")

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function DropOnlineOrderingFields() As Task
        Try
            Await DropColumn("RegularMenu", "SpecialsList")
            Await DropColumn("RegularMenu", "NewItemsList")
            Await DropColumn("RegularMenu", "RibbonColor")
            Await DropColumn("RegularMenu", "RibbonText")
            ' Unlike the column drops above, the table drop runs only when TableExists reports it
            ' present.
            If Await TableExists("NutritionInfo") = True Then
                Await DropTable("NutritionInfo")
            End If
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function DeleteRoomChargeCardSettings() As Task
        Try
            ' One statement removes both keys; matching no rows is not an error.
            Await SqlExecuteAsync("Delete From LocationSettingsStrings Where SettingKey='RoomChargeCardStartSentinel' Or SettingKey='RoomChargeCardEndSentinel'")
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function DropConstraintsOnUserTable() As Task
        Try
            Await DropConstraintsOnTable("Users")
            ' The RowGuid default is added only after DropConstraintsOnTable returns; if that call
            ' throws, this ALTER is skipped.
            Await SqlExecuteAsync("ALTER TABLE [dbo].[Users] ADD  DEFAULT (newid()) FOR [RowGuid]")
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function DropConstraintsOnOptionalGroupsTable() As Task
        Try
            Await DropConstraintsOnTable("OptionalGroups")
            Await SqlExecuteAsync("ALTER TABLE [dbo].[OptionalGroups] ADD  DEFAULT (newid()) FOR [RowGuid]")
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function DropSeatingChartNameIndex() As Task
        Try
            Await DropIndex("SeatingCharts", "SeatingCharts$Caption")
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AlterTicketsWebOrderIdColumnType() As Task
        Try
            ' The named constraint is dropped before the type change; if the drop throws, the
            ' ALTER never runs.
            Await DropConstraintByName("Tickets", "SSMA_CC$Tickets$WebOrderId$disallow_zero_length")
            Await SqlExecuteAsync("ALTER Table Tickets Alter Column WebOrderId Int")
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
