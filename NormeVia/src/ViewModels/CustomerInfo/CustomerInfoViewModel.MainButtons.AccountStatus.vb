' Prints the selected customer's account transactions by asking the data service for report text
' and queuing that text as a print job for the tablet's receipt printer. Any failure is logged and
' nothing is queued.
Imports LormeTia
Imports LormeTia.DataServiceDTOs
Imports NormeVia.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace ViewModels.CustomerInfo
    Partial Public Class CustomerInfoViewModel
        Inherits NormeVia.ViewModels.Base.BaseViewModel

#Region "Private Methods"

        Private Async Function PrintCustomerAccountStatus() As Task
            Try
                Dim customerAccountReportDTO As New HouseAccountTransactionReportDTO
                customerAccountReportDTO.CustomerAccountId = SelectedCustomer.CustomerAccountInfo.CustomerAccountId
                ' The request covers one year back from now, with Previous60DaysOnly also set.
                customerAccountReportDTO.StartDate = DateAdd(DateInterval.Year, -1, Now)
                customerAccountReportDTO.Previous60DaysOnly = True

                Dim reportText As String = Await Dataservice.HttpClient.HouseAccountTransactionReport(customerAccountReportDTO)

                Dim PrintJob As New TabletServerPrintJob
                With PrintJob
                    .DocumentName = "Customer Account #" & SelectedCustomer.CustomerAccountInfo.CustomerAccountId.ToString
                    ' The job is saved as not yet printed, so it is queued rather than printed
                    ' here.
                    .IsPrinted = False
                    .PrinterId = CInt(PosExtensions.Utilities.MiscUtilities.GetTabletReceiptPrinterId)
                    .ReportText = reportText
                    .TimeStamp = Now
                End With

                Await HttpClient.SaveTabletServerPrintJob(PrintJob)
            Catch ex As Exception
                ' A missing account or a failed report call ends here, so no print job is saved.
                Call ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

#End Region

    End Class
End Namespace
