' Creates a placeholder address for the selected customer, saves it through HttpClient, reloads
' the customer, then selects the new address. Errors are logged and not rethrown.
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers
Namespace ViewModels.CustomerInfo
Partial Public Class CustomerInfoViewModel
    Inherits BaseViewModel

    Private Async Function AddAddress() As Task
        Try
            Dim newCustomerDetail As New CustomerDetail With {.CustomerId = SelectedCustomer.CustomerId}
            newCustomerDetail.DeliveryZoneId = Await HttpClient.DefaultDeliveryZoneId

            newCustomerDetail.LocationName = TT_NEW
            Dim thisCustomerDetail = Await HttpClient.SaveCustomerDetail(newCustomerDetail)
            ' Only the id from the saved record is copied back, and the reselection below depends
            ' on it.
            newCustomerDetail.CustomerDetailsId = thisCustomerDetail.CustomerDetailsId
            ' LoadCustomer selects the first address, so the new address is reselected by its id
            ' afterwards.
            Await LoadCustomer(newCustomerDetail.CustomerDetailsId)
            ' If the reloaded list lacks that id, FirstOrDefault leaves SelectedCustomerDetail as
            ' Nothing.
            SelectedCustomerDetail = (From c In SelectedCustomer.CustomerDetails
                                      Where c.CustomerDetailsId = newCustomerDetail.CustomerDetailsId).FirstOrDefault()

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
