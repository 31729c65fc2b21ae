' Loads a customer into the customer info screen and fills the screen's phone, account and
' visibility state from it. If no customer is selected, it first creates a customer and its first
' detail on the server. Exceptions are logged and swallowed, so callers awaiting LoadCustomer
' never see a failure. The editor layout and the page push run only when showEditor is set. The
' account-limit reset and the notifications run on every successful load.
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports Microsoft.VisualBasic
Imports PosExtensions._customerInfo
Imports SettingsHelpers
Namespace ViewModels.CustomerInfo
Partial Public Class CustomerInfoViewModel
    Inherits BaseViewModel

    Public Async Function LoadCustomer(customerDetailsId As Integer, Optional showEditor As Boolean = True) As Task
        Try
            DataEntryPhoneNumberErrorVisible = False
            AddDeleteAddressVisible = False
            ' A zero or negative id skips the fetch, so the customer already in SelectedCustomer
            ' is reused, or a new one is created below if none is set.
            If customerDetailsId > 0 Then
                SelectedCustomer = Await Dataservice.GetCustomer(customerDetailsId, True)
            End If

            Dim deliveryZoneId As Integer
            ' The null-conditional makes a missing SelectedCustomer count the same as a CustomerId
            ' of zero, so both lead to creating a customer.
            If Me.SelectedCustomer?.CustomerId Is Nothing OrElse Me.SelectedCustomer.CustomerId = 0 Then
                deliveryZoneId = Await HttpClient.DefaultDeliveryZoneId
                Dim newCustomerInstance As New Customer With {.TaxExempt = False, .CustomerSince = Now,
                                            .PhoneNumber = PosExtensions._customerInfo.CleanPhoneNumber(Me.PhoneNumberText)}
                ' The customer is saved before the detail because the detail needs the CustomerId
                ' returned by this save.
                newCustomerInstance = Await HttpClient.SaveCustomer(newCustomerInstance)
                SelectedCustomer = newCustomerInstance
                Dim newCustomerDetailInstance As New CustomerDetail With {.CustomerId = newCustomerInstance.CustomerId, .CustomerDetailsId = 0, .DeliveryZoneId = deliveryZoneId}
                newCustomerDetailInstance = Await HttpClient.SaveCustomerDetail(newCustomerDetailInstance)
                ' Adding the saved detail gives the new customer a detail for the FirstOrDefault
                ' lookup that follows.
                SelectedCustomer.CustomerDetails.Add(newCustomerDetailInstance)
            End If
            SelectedCustomerDetail = SelectedCustomer.CustomerDetails.FirstOrDefault
            SelectedCustomer.HasCustomerAccountTransactions = (SelectedCustomer.CustomerAccountInfo.TransactionsInfo.Count > 0)
            CustomerAccountBarcode = SelectedCustomer.CustomerAccountInfo.CardBarcode
            PhoneNumberText = FormatPhoneCallerId(SelectedCustomer.PhoneNumber, Dataservice.PhoneFormatSettings)
            AlternatePhoneText = FormatPhoneCallerId(SelectedCustomer.AlternatePhone, Dataservice.PhoneFormatSettings)
            Me.SelectedCustomer.PhoneNumberType = LormeTia.Enums.ePhoneNumberType.eLandLine

            CustomerAccountsButtonVisible = (CustomerAccountsButtonEnabled AndAlso CustomerAccountsButtonPermission)
            If _IsFromCustomerAccountButton = True Then
                SummaryVisible = False
                LoyaltyCardVisible = False
                OrderHistoryVisible = False
                CustomerAccountVisible = True
            End If
            If showEditor Then
                ' Len of a trimmed Nothing is 0, so a missing geocode triggers the distance lookup
                ' just as a blank one does.
                If Len(Trim(SelectedCustomerDetail.Geocode)) = 0 Then
                    GetDistanceDuration()
                End If
                ' The comparison yields a nullable Boolean, and a missing card id defaults to
                ' False, so the no-card panel is shown.
                NoLoyaltyCardVisible = (SelectedCustomer.LoyaltyCardInfo.LoyaltyCardId > 0).GetValueOrDefault() = False
                NoCustomerAccountVisible = (SelectedCustomer.CustomerAccountInfo.CustomerAccountId <= 0)

                KeyboardEnabled = True
                PhoneNumberPadEnabled = Not KeyboardEnabled
                InputFieldsVisible = True
                PhoneNumberVisible = False
                CustomerLookupVisible = False
                SetActiveElementName("txtLastName")
                ' Pages are cached except when the screen was opened from order entry.
                WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.frmCustomer, .CachePages = Not CalledFromOrderEntryScreen})
            End If
            SelectedCustomerAccountLimitId = 0
            CustomerAccountLimitPresetsCount()
            OnPropertyChanged("SelectedCustomer")
            WeakReferenceMessenger.Default.Send(New MessengerCustomerInfo With {.MessageType = eMessengerCustomerInfo.AttachProperties})
            WeakReferenceMessenger.Default.Send(New DeliveryZonesScrollIntoViewMessage())
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class
End Namespace
