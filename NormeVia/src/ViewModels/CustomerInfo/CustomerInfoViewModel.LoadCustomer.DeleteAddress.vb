' Deletes the selected customer address from the loaded customer's list and from the database. It
' then moves that address's tickets onto the customer's first remaining address.
Imports SettingsHelpers
Imports LormeTia
Imports System.Threading.Tasks
Imports CommunityToolkit.Mvvm.Input
Imports CloudClient
Namespace ViewModels.CustomerInfo
Partial Public Class CustomerInfoViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    Private Async Function DeleteAddress() As Task
        Try
            Dim deleteCustomerDetailsId = SelectedCustomerDetail.CustomerDetailsId
            Dim cd = SelectedCustomer.CustomerDetails.Where(Function(x) x.CustomerDetailsId = deleteCustomerDetailsId).FirstOrDefault
            ' Tickets need another address to move to, so the only address is kept.
            If Not SelectedCustomer.CustomerDetails.Any(Function(x) x.CustomerDetailsId <> deleteCustomerDetailsId) Then Return
            SelectedCustomer.CustomerDetails.Remove(cd)
            Dim query = "Delete From CustomerDetails Where CustomerDetailsId = " & deleteCustomerDetailsId
            Await Dataservice.SqlExecute(query)
            ' This runs after the Remove, so the first address still in the list becomes both the
            ' new selection and the tickets' new owner.
            SelectedCustomerDetail = SelectedCustomer.CustomerDetails.FirstOrDefault
            query = "Update Tickets Set CustomerDetailsId = " & SelectedCustomerDetail.CustomerDetailsId & " Where CustomerDetailsId = " & deleteCustomerDetailsId
            Await Dataservice.SqlExecute(query)
            ' This step is reached only when both statements have completed.
            AddDeleteAddressVisible = False
        Catch ex As Exception
            ' Exceptions are logged, not rethrown, and the steps after the failing one are
            ' skipped.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class
End Namespace
