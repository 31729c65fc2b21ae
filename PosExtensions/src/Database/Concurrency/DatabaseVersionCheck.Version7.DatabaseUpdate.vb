' Applies one block of database upgrade steps. DatabaseUpdate7 first awaits PreviousDbCheck, then
' runs each numbered step whose version threshold is above the current database version, in
' ascending order. For example, a database at version 157 skips the checks for below 152 through
' below 157 and runs only the steps guarded by 158 through 162. Steps either send SQL through the
' shared mAdo object or call helper methods. The registry flag at the end is written only if no
' step throws.
Imports SettingsHelpers
Imports PosExtensions.Database.DatabaseHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Logs and swallows any exception, so a failed caption update never interrupts a caller.
    ''' </summary>
    Private Async Function UpdateRetailItemTypeReportCaption() As Task
        Try
            Await mAdo.SqlExecuteAsync("Update ItemTypes Set ReportCaption='Retail (Scanned) Items' Where ItemTypeId = 4")
        Catch e As Exception
            ErrorLog.WriteErrorLog(e)
        End Try
    End Function

    Public Async Function DatabaseUpdate7(latestDatabaseUpdate As Integer, currentDatabaseVersion As Integer) As Task
        Try
            ' Awaited before any step, with the same version that gates the steps below.
            Await PreviousDbCheck(currentDatabaseVersion)


            'Update 100
            If currentDatabaseVersion < 152 Then
                Await UpdateLoyaltyCardPaymentMethod()
            End If

            'Update 101
            If currentDatabaseVersion < 153 Then
                Await AddTicketsLoyaltyBonusField()
            End If

            'Update 102
            If currentDatabaseVersion < 154 Then
                ' Each delete is a separate statement, so an exception partway through leaves the
                ' earlier deletes applied and skips every later step.
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey='OrderEntryScreenSuspendButton'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey='LargeMenuCategoriesButtons'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey='ShowAddGratuityButton'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey='RetailModuleEnabled'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey='RemainOnPreviousCategorySelection'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey='AllowDuplicateModifiers'")
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey='AutoDisplayMandatoryOptionalOnly'")
            End If


            'Update 103
            If currentDatabaseVersion < 155 Then
                Await AddOrderEntryGratuityButtonPermission()
            End If

            'Update 104
            If currentDatabaseVersion < 156 Then
                Await mAdo.SqlExecuteAsync("Update LocationSettingsTypes Set ParentCategoryId = 4 Where LocationSettingsTypeId = 42")
            End If

            'Update 105
            If currentDatabaseVersion < 157 Then
                Await AddManagerPermissions()
            End If

            'Update 106
            If currentDatabaseVersion < 158 Then
                Await AddManagerShutdownPermission()
            End If

            'Update 107
            If currentDatabaseVersion < 159 Then
                ' Order matters here. Both exact-name matches run before the names are upper-cased
                ' on the next lines. Otherwise the mixed-case WHERE values would no longer match
                ' the stored names.
                Await mAdo.SqlExecuteAsync("Update EndOfDayReports Set ReportName = 'ORDER VOIDS' Where ReportName ='Ticket Voids Report'")
                Await mAdo.SqlExecuteAsync("Update EndOfDayReports Set Disable = 1 Where ReportName ='Driver Liability Report'")
                Await mAdo.SqlExecuteAsync("Update EndOfDayReports Set ReportName=Upper(ReportName)")
            End If

            'Update 108
            If currentDatabaseVersion < 160 Then
                Await mAdo.SqlExecuteAsync("Delete From LocationSettingsBoolean Where SettingKey = 'SurchargeDeductDiscounts'")
            End If

            'Update 109
            If currentDatabaseVersion < 161 Then
                Await AddSeatingChartDetailsFields()
            End If

            'Update 110
            If currentDatabaseVersion < 162 Then
                Await DeleteUnusedSettingsBeta()
            End If


            ' Reached only when every step above completed without throwing, because an exception
            ' jumps straight to the Catch.
            RegistryHelpers.RegWrite("GeneralSettings\Version9", "UpgradeVersion7", "0")

        Catch ex As Exception
            ' The error is logged and rethrown, so the caller does not see this stage as completed.
            ErrorLog.WriteErrorLog(ex)
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Errors are logged but not rethrown, unlike in DatabaseUpdate7.
    ''' </summary>
    Private Async Function RemoveTicketDetailsItemStatusIdForeignKey() As Task
        Try
            Await DropForeignKey("TicketDetails", "ItemStatusId")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


End Class

End Namespace
