' Two upgrade steps for database version 149, each sending raw SQL through mAdo and logging any
' exception instead of faulting the returned Task.
Imports PosExtensions.Database.EntityFramework
Imports PosExtensions.Database.Translations
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

#Region "Version 149"

#Region "DropRemoteDisplayLogConstraints"
    Private Async Function DropRemoteDisplayLogConstraints() As Task
        ' All three drops share one Try, so a failure on any drop skips the drops after it.
        Try
            Await mAdo.SqlExecuteAsync($"ALTER TABLE REMOTEDISPLAYLOG DROP CONSTRAINT SSMA_CC$RemoteDisplayLog$CustomerName$disallow_zero_length")
            Await mAdo.SqlExecuteAsync($"ALTER TABLE REMOTEDISPLAYLOG DROP CONSTRAINT SSMA_CC$RemoteDisplayLog$PhoneNumber$disallow_zero_length")
            Await mAdo.SqlExecuteAsync($"ALTER TABLE REMOTEDISPLAYLOG DROP CONSTRAINT SSMA_CC$RemoteDisplayLog$ItemName$disallow_zero_length")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
#End Region

#Region "FixHotelInterfaceLocationSettingsType"
    Private Async Function FixHotelInterfaceLocationSettingsType() As Task
        Try
            ' Each matching row becomes its own parent category: a type with id 7 gets
            ' ParentCategoryId 7.
            Await mAdo.SqlExecuteAsync("Update LocationSettingsTypes Set ParentCategoryId = LocationSettingsTypeId Where SettingTypeDesc='Hotel Interface'")
        Catch ex As Exception
            ' Errors are logged and swallowed here too, so callers never see a failed update.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

#End Region


End Class
End Namespace
