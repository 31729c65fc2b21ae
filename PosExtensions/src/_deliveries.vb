Imports SettingsHelpers
Imports Microsoft.VisualBasic

''' <summary>
''' Delivery helpers that read the Delivery registry section or tidy the DeliveryZones table.
''' </summary>
Public Class _deliveries

    ''' <summary>
    ''' The map interface as earlier versions kept it in the registry; not a number reads as 0.
    ''' </summary>
    Public Shared Function DeliveryMapInterfaceLegacy() As Double
        Try
            Dim value As String = RegistryHelpers.RegRead("Delivery", "DeliveryMapInterface")
            Return If(IsNumeric(value), CDbl(value), 0)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DeliveryMapInterfaceLegacy")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Zones whose Disable or ButtonPosition is NULL would drop out of the "Disable = 0" lists,
    ''' so they are set to 0 before the zones are read.
    ''' </summary>
    Public Shared Async Function DeliveryZonesFix() As Task
        Try
            Await mAdo.SqlExecuteAsync("Update DeliveryZones Set Disable = 0 Where Disable Is Null")
            Await mAdo.SqlExecuteAsync("Update DeliveryZones Set ButtonPosition = 0 Where ButtonPosition Is Null")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DeliveryZonesFix")
        End Try
    End Function

End Class
