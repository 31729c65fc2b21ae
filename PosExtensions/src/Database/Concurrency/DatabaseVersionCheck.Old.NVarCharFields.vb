' Schema and data upgrade steps for the partial DatabaseVersionCheck class, grouped into regions
' by the database version that needs them. Each step builds SQL text and runs it through
' mAdo.SqlExecuteAsync. Any exception is caught and written with ErrorLog.WriteErrorLog rather
' than rethrown, so a failed step never stops its caller. Table names are wrapped in brackets,
' while column names are inserted exactly as given. Only AddNVarCharField reports its outcome, as
' a Boolean.
Imports LormeTia
Imports System.Threading.Tasks
Imports SettingsHelpers
Imports System.Text.Json

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

#Region "DatabaseVersion132"

    ''' <summary>
    ''' Adds an NVarChar(MAX) column; if the Alter Table fails, the error is only logged and the
    ''' caller cannot tell.
    ''' </summary>
    Private Async Function AddNVarCharFieldMax(ByVal tableName As String, ByVal columnName As String) As Task
        Try
            Await mAdo.SqlExecuteAsync("Alter Table [" & tableName & "] Add " & columnName & "    NVarChar(MAX)")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True once the Alter Table completes and False when it throws, so callers can act on
    ''' the result; for example, a length of 50 yields "NVarChar(50)".
    ''' </summary>
    Private Async Function AddNVarCharField(ByVal tableName As String, ByVal columnName As String, ByVal length As Integer) As Task(Of Boolean)
        Try
            Await mAdo.SqlExecuteAsync("Alter Table [" & tableName & "] Add " & columnName & "    NVarChar(" & length & ")")
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

#End Region

#Region "DatabaseVersion135"

    ''' <summary>
    ''' Follows the same pattern as AddNVarCharFieldMax, but adds a VarBinary(MAX) column.
    ''' </summary>
    Private Async Function AddVarBinaryColumnMax(ByVal tableName As String, ByVal columnName As String) As Task
        Try
            Await mAdo.SqlExecuteAsync("Alter Table [" & tableName & "] Add " & columnName & "    VarBinary(MAX)")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

#Region "DatabaseVersion47"

    Private Async Function AddOnlineOrderingDeliveryZones() As Task
        Try
            'Remove the global ADO delivery zone logic
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where SettingKey='DefaultWebDeliveryZone' or SettingKey='FreeWebDeliveryZone'")

            ' Both zones must be inserted before the settings rows, because the IDs they return
            ' become each setting's SettingValue. The free zone differs only in its name, its
            ' description and a zero charge.
            Dim DefaultDeliveryZoneId As Integer = Await _customerInfo.InsertDeliveryZoneAndReturnID(New DeliveryZone With {.ButtonPosition = 1, .ZoneName = "Web Order", .ZoneDescription = "Default Web Order Delivery Zone", .ZoneCharge = 2.5, .TaxRateId = 5, .Disable = False, .FreeLimit = 0})
            Dim DefaultFreeDeliveryZoneId As Integer = Await _customerInfo.InsertDeliveryZoneAndReturnID(New DeliveryZone With {.ButtonPosition = 1, .ZoneName = "Free Web Order", .ZoneDescription = "Default Free Web Order Delivery Zone", .ZoneCharge = 0, .TaxRateId = 5, .Disable = False, .FreeLimit = 0})

            ' The earlier delete leaves exactly one row per key after these inserts. A failure at
            ' any step skips the remaining steps without undoing the delete.
            Await mAdo.SqlExecuteAsync("Insert Into LocationSettingsNumeric (SettingKey,LocationSettingsTypeId,SettingValue,Description,HelpID) Values ('DefaultWebDeliveryZone',20," & DefaultDeliveryZoneId & ",'Select the delivery zone for regular deliveries. A valid delivery zone is required for all online orders.',0)")
            Await mAdo.SqlExecuteAsync("Insert Into LocationSettingsNumeric (SettingKey,LocationSettingsTypeId,SettingValue,Description,HelpID) Values ('FreeWebDeliveryZone',20," & DefaultFreeDeliveryZoneId & ",'Select the delivery zone for free deliveries. A valid delivery zone is required for all online orders.',0)")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
#End Region

#Region "DatabaseVersion50"
    Private Async Function AddOrderTypesCallCenterEnabledField() As Task
        Try
            Await AddBooleanField("OrderTypes", "CallCenterEnabled")
            ' Rows that already exist get CallCenterEnabled = 1 once the column has been added.
            Await mAdo.SqlExecuteAsync("Update OrderTypes Set CallCenterEnabled = 1")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
#End Region

#Region "DatabaseVersion55"

    Private Async Function AddOrderTypesIncludeMinimumTipField() As Task
        Try
            Await AddBooleanField("OrderTypes", "IncludeInMinimumTipDeclaration")
            Await AddIntegerFieldDefaultValue("OrderTypes", "IncludeInMinimumTipDeclaration", 1)
            ' Sets every order type already present to 1, matching the value passed as the field's
            ' default.
            Await mAdo.SqlExecuteAsync("Update OrderTypes Set IncludeInMinimumTipDeclaration = 1")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


#End Region


End Class
End Namespace
