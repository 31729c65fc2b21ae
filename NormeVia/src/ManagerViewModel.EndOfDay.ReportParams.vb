' Builds the parameters for the end-of-day report from the VAT rate, the mini report header text
' and four boolean settings read one after another.
Imports System.Threading.Tasks
Imports LormeTia
Imports SettingsHelpers

Partial Public Class ManagerViewModel

    Private Async Function GetCreateEndOfDayReportParamsDTO() As Task(Of CreateEndOfDayReportParamsDTO)
        Try
            Dim gr As New CreateEndOfDayReportParamsDTO
            With gr
                .VatTax = VatTax
                .HeaderText = Dataservice.MiniReportHeaderText
                .EndOfDayIncludeScheduledOrders = Await GetBooleanSetting("EndOfDayIncludeScheduledOrders")
                .ReportsIncludeGratuities = Await GetBooleanSetting("ReportsIncludeGratuities")
                .ReportsIncludeDeliveryCharges = Await GetBooleanSetting("ReportsIncludeDeliveryCharges")
                .ReportsIncludeSurcharges = Await GetBooleanSetting("ReportsIncludeSurcharges")
            End With
            Return gr
        Catch ex As System.Exception
            ErrorLog.WriteErrorLog(ex)
            ' On any failure, including a failed settings read, Nothing is returned, so callers
            ' must check for it before use.
            Return Nothing
        End Try
    End Function

End Class
