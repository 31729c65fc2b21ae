' Customer screen actions for order entry: opening a customer for editing, blocking and
' unblocking, and caller-ID lookup. Each action that changes or picks a customer ends by calling
' LoadCustomer with True, so the selected customer is reloaded after the server or search call
' finishes. Block and unblock need SelectedCustomer and SelectedCustomerDetail to be set already.
' Every method catches and logs its exceptions, so callers never see a failure.
Imports LormeTia
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports PosExtensionsStandard
Imports SettingsHelpers
Imports Syncfusion.SfPopupLayout.XForms
Imports Xamarin.Forms
Imports Xamarin.Forms.Extensions
Imports CommunityToolkit.Mvvm.Messaging
Imports VB = Microsoft.VisualBasic

Namespace ViewModels.CustomerInfo
Partial Public Class CustomerInfoViewModel
    Inherits BaseViewModel

#Region "Public Methods"

    Public Async Function EditCustomerFromOrderEntryScreen(customerDetailsId As Integer) As Task
        Try
            ' Clears the previous customer's state before the order-entry flags below are set.
            ResetFields()
            OrderTypeId = OrderTypeId

            CustomerAccountsButtonPermission = CurrentUser.CurrentPermission.AllowHouseAccounts.GetValueOrDefault()
            ' The button shows only when it is enabled and the user may use house accounts; a
            ' missing permission counts as False.
            CustomerAccountsButtonVisible = CustomerAccountsButtonEnabled AndAlso CurrentUser.CurrentPermission.AllowHouseAccounts.GetValueOrDefault()
            IsFromCustomerAccountButton = IsFromCustomerAccountButton
            ContinueButtonText = If(IsFromCustomerAccountButton, TT_FINISHED, TT_CONTINUE)

            CalledFromOrderEntryScreen = True
            CalledFromCallCenterScreen = False

            ' A positive id loads that customer; zero or less sends a message that opens the phone
            ' number entry screen instead.
            If customerDetailsId > 0 Then
                Await LoadCustomer(customerDetailsId, True)
            Else
                WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.EnterCustomerPhoneNumberScreen})
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function BlockCustomer(reason As String) As Task
        Try
            Await HttpClient.BlockCustomer(SelectedCustomer.CustomerId, reason)
            ' Reloads the same detail record so the view reflects the new blocked state.
            Await LoadCustomer(SelectedCustomerDetail.CustomerDetailsId, True)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
#End Region

    Private Async Function UnblockCustomer() As Task
        Try
            Await HttpClient.UnblockCustomer(SelectedCustomer.CustomerId)
            Await LoadCustomer(SelectedCustomerDetail.CustomerDetailsId, True)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function CallerIdButtonClicked(phoneNumber As String) As Task
        Try
            Await GetCustomerSearchResults(phoneNumber, True)
            PhoneNumberText = phoneNumber
            ' Even with no match, LoadCustomer still runs, with id 0; otherwise the first search
            ' result is loaded.
            If CustomerSearchResults.Count = 0 Then
                Await LoadCustomer(0, True)
            Else
                Await LoadCustomer(CustomerSearchResults.First.CustomerDetailsId, True)
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function FillCallerIdList() As Task
        Try

            Dim temp = Await HttpClient.GetCallerIdLog(20)
            ' The phone icon shows only when the caller-ID log comes back empty.
            CallerIdPhoneIconVisible = temp.Count <= 0
            CallerIdList = New List(Of CallerIDLogInfo)(temp)
            OnPropertyChanged("CallerIdList")

            temp = Nothing
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
