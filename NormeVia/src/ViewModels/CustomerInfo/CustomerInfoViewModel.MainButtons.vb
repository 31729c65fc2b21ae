' Turns the main button taps on the customer information screen into actions. The single
' dispatcher receives a lowercase button id and either toggles view-model visibility flags,
' prepares compose and prompt state, saves the customer, or sends messenger messages that other
' handlers act on to change pages, open maps or show notifications. The SMS and continue paths
' follow one order: validate the phone, run the word filter, clean and save both phone numbers,
' then move on. The function returns True when the tap is handled, including when validation
' fails, and returns False only when an exception is caught and logged.
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.PresetConfigMessenger
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia.ReportPrintMessenger
Imports Microsoft.VisualBasic
Imports PosExtensions
Imports SettingsHelpers

Namespace ViewModels.CustomerInfo
    Partial Public Class CustomerInfoViewModel
        Inherits BaseViewModel

#Region "Main Buttons Tapped"

        ' <summary>
        ' Process the MainButtonClicked messages from Xamarin
        ' The Button Id is sent Lowercase with no spaces.
        ' </summary>
        Private Async Function MainButtonClicked(ByVal buttonId As String) As Task(Of Boolean)
            Try
                ' The id is lowercased again here, so matching ignores case. An id that matches no
                ' case falls through and still returns True.
                Select Case buttonId.ToLower
                    Case "showhidekeyboard"
                        KeyboardVisible = Not KeyboardVisible
                    Case "hidekeyboard"
                        KeyboardVisible = False
                    Case "block"
                        ' Opens the on-screen keyboard in block-customer mode, with the prompt
                        ' text and the selected customer's id.
                        ShowKeyboard(eOnScreenKeyboardType.BlockCustomer, "ENTER THE REASON TO BLOCK THE CUSTOMER", 50, "", "", SelectedCustomer.CustomerId, False)
                    Case "unblock"
                        Await UnblockCustomer()
                    Case "refreshdistanceduration"
                        GetDistanceDuration()
                    Case "changecustomer"
                        ' The flag is copied before ResetFields and restored after it, so the new
                        ' customer search keeps its original caller. The current page is then
                        ' popped and a fresh, uncached CustomerInfo page is pushed.
                        Dim callFromOrderEntryScreen As Boolean = CalledFromOrderEntryScreen
                        ResetFields()
                        CalledFromOrderEntryScreen = callFromOrderEntryScreen
                        WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage())
                        WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = XamarinPageType.CustomerInfo, .CachePages = False})

                    Case "history"
                        ' The history list is awaited before the view is toggled, so the panel
                        ' opens on loaded data. HideBottomViews is given the section name so it
                        ' can close the other bottom panels.
                        Await GetOrderHistoryList()
                        HideBottomViews("history")
                        OrderHistoryVisible = Not OrderHistoryVisible
                    Case "summary"
                        HideBottomViews("summary")
                        SummaryVisible = Not SummaryVisible
                    Case "directions"
                        Dim destinationAddress As String = ""
                        ' Builds the destination from trimmed parts joined by spaces. For example,
                        ' "12", "Main St", "Town", "A1B 2C3" and an empty suffix give "12 Main St
                        ' Town A1B 2C3 ", with a trailing space.
                        destinationAddress = destinationAddress & Trim(SelectedCustomerDetail.StreetNumber) & " "
                        destinationAddress = destinationAddress & Trim(SelectedCustomerDetail.Street) & " "
                        destinationAddress = destinationAddress & Trim(SelectedCustomerDetail.City) & " "
                        destinationAddress = destinationAddress & Trim(SelectedCustomerDetail.PostalCode) & " "
                        destinationAddress = destinationAddress & Trim(Dataservice.DeliveryMapSettings.DeliveryMapLocationSuffix)

                        ' Directions need both ends, so the map origin is sent with the
                        ' destination and the localized button captions.
                        Dim showMapMessage As New ShowCustomerInfoDirectionsMessage
                        showMapMessage.OriginAddress = MapOriginAddress
                        showMapMessage.DestinationAddress = destinationAddress
                        showMapMessage.RefreshText = TT_REFRESH
                        showMapMessage.PrintText = TT_PRINT
                        showMapMessage.FinishedText = TT_FINISHED

                        WeakReferenceMessenger.Default.Send(showMapMessage)
                    Case "map"
                        Dim destinationAddress As String = ""
                        ' Builds the same address string as the directions case. Only the
                        ' destination goes into the map message.
                        destinationAddress = destinationAddress & Trim(SelectedCustomerDetail.StreetNumber) & " "
                        destinationAddress = destinationAddress & Trim(SelectedCustomerDetail.Street) & " "
                        destinationAddress = destinationAddress & Trim(SelectedCustomerDetail.City) & " "
                        destinationAddress = destinationAddress & Trim(SelectedCustomerDetail.PostalCode)
                        destinationAddress = destinationAddress & " " & Trim(Dataservice.DeliveryMapSettings.DeliveryMapLocationSuffix)

                        Dim showMapMessage As New ShowCustomerInfoMapMessage
                        showMapMessage.DestinationAddress = destinationAddress
                        showMapMessage.RefreshText = TT_REFRESH
                        showMapMessage.PrintText = TT_PRINT
                        showMapMessage.FinishedText = TT_FINISHED

                        WeakReferenceMessenger.Default.Send(showMapMessage)
                    Case "smsprimary", "sms"
                        ' When validation fails, the phone error is shown, txtPhone becomes the
                        ' focus target, and a focus request is sent. The notification title gives
                        ' the minimum required length. Returning True marks the tap as handled
                        ' without saving anything.
                        If PhoneNumberIsValid() = False Then
                            DataEntryPhoneNumberErrorVisible = True
                            ActiveElementName = "txtPhone"
                            OnPropertyChanged("ActiveElementName")
                            WeakReferenceMessenger.Default.Send(New MessengerCustomerInfo() With {.MessageType = eMessengerCustomerInfo.RequestFocus})

                            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = TT_INVALIDPHONE, .MessageType = NotificationMessageType.ErrorMessage, .Title = TT_PHONENUMBERERROR & ". " & TT_MINIMUMPHONENUMBERLENGTH & ": " & phoneNumberRequiredLength})
                            Return True
                        End If

                        ' The word filter runs before the save, so the filtered field values are
                        ' what gets stored.
                        RunWordFilter()

                        ' Both numbers are cleaned and saved, whichever one is texted, so the
                        ' stored record matches both text boxes before the SMS editor opens.
                        SelectedCustomer.PhoneNumber = _customerInfo.CleanPhoneNumber(PhoneNumberText)
                        SelectedCustomer.AlternatePhone = _customerInfo.CleanPhoneNumber(AlternatePhoneText)
                        Await HttpClient.SaveCustomer(SelectedCustomer)

                        ' The editor starts over with the raw text-box number, not the cleaned
                        ' one, and only then is it made visible.
                        Await SmsEditorRef.StartOver(PhoneNumberText)
                        MainWindowRef.SmsEditorVisible = True
                        Return True
                    Case "smsalternate"
                        ' Same validation flow as the primary number, but it checks the alternate
                        ' phone and focuses txtAlternatePhone.
                        If AlternatePhoneIsValid() = False Then
                            DataEntryPhoneNumberErrorVisible = True
                            ActiveElementName = "txtAlternatePhone"
                            OnPropertyChanged("ActiveElementName")
                            WeakReferenceMessenger.Default.Send(New MessengerCustomerInfo() With {.MessageType = eMessengerCustomerInfo.RequestFocus})

                            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = TT_INVALIDPHONE, .MessageType = NotificationMessageType.ErrorMessage, .Title = TT_PHONENUMBERERROR & ". " & TT_MINIMUMPHONENUMBERLENGTH & ": " & phoneNumberRequiredLength})
                            Return True
                        End If

                        RunWordFilter()

                        SelectedCustomer.PhoneNumber = _customerInfo.CleanPhoneNumber(PhoneNumberText)
                        SelectedCustomer.AlternatePhone = _customerInfo.CleanPhoneNumber(AlternatePhoneText)
                        Await HttpClient.SaveCustomer(SelectedCustomer)

                        ' Starts the SMS editor for the alternate number after the same
                        ' filter-and-save steps as the primary case.
                        Await SmsEditorRef.StartOver(AlternatePhoneText)
                        MainWindowRef.SmsEditorVisible = True
                        Return True
                    Case "email"
                        ' Sets up the compose panel for email. Subject and body are cleared, the
                        ' recipient is the customer's email, focus goes to the subject, and the
                        ' input fields are hidden while the panel is open.
                        EmailSmsHeader = TT_SENDEMAIL
                        EmailSmsMessageRecipient = SelectedCustomer.Email
                        EmailSmsButtonIconData = "F1 M 18,23L 58,23L 58,53L 18,53L 18,23 Z M 22,49L 54,49L 54,31L 38,43L 22,31L 22,49 Z M 23,27L 38,38L 53,27L 23,27 Z "
                        EmailSmsMessageSubject = ""
                        EmailSmsMessageBody = ""
                        ActiveElementName = "txtMessageSubject"
                        ComposeMessageSubjectEnabled = True
                        SendMessageButtonText = TT_SENDEMAIL
                        MessageComposeVisible = True
                        InputFieldsVisible = False
                    Case "cancelmessage"
                        ' Reverses the compose state that the email case set, without sending
                        ' anything.
                        MessageComposeVisible = False
                        InputFieldsVisible = True
                    Case "sendmessage"
                        ' When the compose icon equals this other literal, rather than the one the
                        ' email case sets, nothing is sent and the compose panel stays open.
                        If EmailSmsButtonIconData = "M256 32C114.6 32 0 125.1 0 240c0 49.6 21.4 95 57 130.7C44.5 421.1 2.7 466 2.2 466.5c-2.2 2.3-2.8 5.7-1.5 8.7 1.3 3 4.1 4.8 7.3 4.8 66.3 0 116-31.8 140.6-51.4 32.7 12.3 69 19.4 107.4 19.4 141.4 0 256-93.1 256-208S397.4 32 256 32zM128.2 304H116c-4.4 0-8-3.6-8-8v-16c0-4.4 3.6-8 8-8h12.3c6 0 10.4-3.5 10.4-6.6 0-1.3-.8-2.7-2.1-3.8l-21.9-18.8c-8.5-7.2-13.3-17.5-13.3-28.1 0-21.3 19-38.6 42.4-38.6H156c4.4 0 8 3.6 8 8v16c0 4.4-3.6 8-8 8h-12.3c-6 0-10.4 3.5-10.4 6.6 0 1.3.8 2.7 2.1 3.8l21.9 18.8c8.5 7.2 13.3 17.5 13.3 28.1.1 21.3-19 38.6-42.4 38.6zm191.8-8c0 4.4-3.6 8-8 8h-16c-4.4 0-8-3.6-8-8v-68.2l-24.8 55.8c-2.9 5.9-11.4 5.9-14.3 0L224 227.8V296c0 4.4-3.6 8-8 8h-16c-4.4 0-8-3.6-8-8V192c0-8.8 7.2-16 16-16h16c6.1 0 11.6 3.4 14.3 8.8l17.7 35.4 17.7-35.4c2.7-5.4 8.3-8.8 14.3-8.8h16c8.8 0 16 7.2 16 16v104zm48.3 8H356c-4.4 0-8-3.6-8-8v-16c0-4.4 3.6-8 8-8h12.3c6 0 10.4-3.5 10.4-6.6 0-1.3-.8-2.7-2.1-3.8l-21.9-18.8c-8.5-7.2-13.3-17.5-13.3-28.1 0-21.3 19-38.6 42.4-38.6H396c4.4 0 8 3.6 8 8v16c0 4.4-3.6 8-8 8h-12.3c-6 0-10.4 3.5-10.4 6.6 0 1.3.8 2.7 2.1 3.8l21.9 18.8c8.5 7.2 13.3 17.5 13.3 28.1.1 21.3-18.9 38.6-42.3 38.6z" Then
                            Return True
                        End If
                        ' The compose panel is closed before the send is awaited, so the input
                        ' fields come back even while the email is still going out.
                        MessageComposeVisible = False
                        InputFieldsVisible = True
                        Await SendEmail(EmailSmsMessageSubject, EmailSmsMessageBody, SelectedCustomer.Email)
                    Case "cancel"
                        ' Only hides the customer info view. The cancelorder case also sends
                        ' HideCustomerInfoScreen for other listeners.
                        MainWindowRef.CustomerInfoVisible = False
                    Case "cancelorder"
                        MainWindowRef.CustomerInfoVisible = False
                        WeakReferenceMessenger.Default.Send(New HideCustomerInfoScreen())
                    Case "continue"
                        ' Continue uses the same validate, filter, clean and save sequence as the
                        ' SMS cases before it hands the customer on.
                        If PhoneNumberIsValid() = False Then
                            DataEntryPhoneNumberErrorVisible = True
                            ActiveElementName = "txtPhone"
                            OnPropertyChanged("ActiveElementName")
                            WeakReferenceMessenger.Default.Send(New MessengerCustomerInfo() With {.MessageType = eMessengerCustomerInfo.RequestFocus})

                            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = TT_INVALIDPHONE, .MessageType = NotificationMessageType.ErrorMessage, .Title = TT_PHONENUMBERERROR & ". " & TT_MINIMUMPHONENUMBERLENGTH & ": " & phoneNumberRequiredLength})
                            Return True
                        End If

                        RunWordFilter()

                        SelectedCustomer.PhoneNumber = _customerInfo.CleanPhoneNumber(PhoneNumberText)
                        SelectedCustomer.AlternatePhone = _customerInfo.CleanPhoneNumber(AlternatePhoneText)
                        Await HttpClient.SaveCustomer(SelectedCustomer)
                        ' A numeric loyalty card id is converted, so "123" gives 123. Anything
                        ' non-numeric, empty or Nothing gives 0.
                        Dim loyaltyCardId As Integer = If(IsNumeric(SelectedCustomer.LoyaltyCardId), CInt(SelectedCustomer.LoyaltyCardId), 0)
                        ' Carries the chosen address, order type, caller flags, delivery zone and
                        ' loyalty id to the order flow. A null TaxExempt is sent as False.
                        Dim continueMessage = New CustomerInfoContinueMessage() With {.CustomerDetailsId = SelectedCustomerDetail.CustomerDetailsId, .OrderTypeId = OrderTypeId, .CalledFromOrderEntryScreen = CalledFromOrderEntryScreen, .TaxExempt = SelectedCustomer.TaxExempt.GetValueOrDefault, .DeliveryZoneId = SelectedCustomerDetail.DeliveryZoneId, .LoyaltyCardId = loyaltyCardId, .IsFromCustomerAccountButton = IsFromCustomerAccountButton, .CalledFromCallCenterScreen = CalledFromCallCenterScreen}
                        WeakReferenceMessenger.Default.Send(continueMessage)
                        ' When the order entry screen did not open this view, ProcessOrder is
                        ' pushed and the CustomerInfo and LoyaltyCard pages are removed from the
                        ' stack. Otherwise the view just pops back to the caller.
                        If CalledFromOrderEntryScreen = False Then
                            WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.ProcessOrder})
                            WeakReferenceMessenger.Default.Send(New XamarinRemovePageMessage() With {.PageType = XamarinPageType.CustomerInfo})
                            WeakReferenceMessenger.Default.Send(New XamarinRemovePageMessage() With {.PageType = XamarinPageType.LoyaltyCard})
                        Else
                            WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage())
                        End If
                    Case "loyalty" 'Loyalty Card Page
                        ' Each bottom panel first closes the others through HideBottomViews, then
                        ' toggles its own visibility.
                        HideBottomViews("loyaltycard")
                        LoyaltyCardVisible = Not LoyaltyCardVisible

                    Case "rewards" 'Reward or Coupon
                        HideBottomViews("rewards")
                        RewardsVisible = Not RewardsVisible
                    Case "customeraccount" 'Customer Account
                        ' The barcode panel is closed first, so the account view never reopens
                        ' with it showing.
                        CustomerAccountBarcodeVisible = False
                        HideBottomViews("customeraccount")
                        CustomerAccountVisible = Not CustomerAccountVisible
                    Case "customeraccountlimitpreset1", "customeraccountlimitpreset2", "customeraccountlimitpreset3", "customeraccountlimitpreset4"
                        ' The preset number comes from the id, so "customeraccountlimitpreset3"
                        ' gives 3. Tapping the preset that is already selected clears the
                        ' selection to 0.
                        Dim index = CInt(Replace(buttonId.ToLower, "customeraccountlimitpreset", ""))
                        If SelectedCustomerAccountLimitId <> index Then
                            SelectedCustomerAccountLimitId = index
                        Else
                            SelectedCustomerAccountLimitId = 0
                        End If

                    Case "newcustomeraccount"
                        Await NewCustomerAccount()

                    Case "customeraccountprint" 'Print Customer Account Status
                        Await PrintCustomerAccountStatus()
                    Case "customeraccountpayment"
                        ' Clears any earlier entry and error before the payment panel is shown.
                        CustomerAccountPaymentText = ""
                        CustomerAccountPaymentErrorVisible = False
                        CustomerAccountPaymentVisible = True
                    Case "customeraccountbarcode" 'Show Customer Account Barcode Attached To Customer Account
                        CustomerAccountBarcodeVisible = True
                    Case "customeraccountbarcodefinished"
                        CustomerAccountBarcodeVisible = False
                    Case "customeraccountbarcodesave"
                        ' Updates the in-memory account first, then the database row. Single
                        ' quotes are doubled so the barcode stays inside the SQL string literal,
                        ' and a Nothing barcode is stored as an empty string.
                        SelectedCustomer.CustomerAccountInfo.CardBarcode = CustomerAccountBarcode
                        Dim sql = "Update CustomerAccounts Set CardBarcode = '" & If(CustomerAccountBarcode, "").Replace("'", "''") & "' Where CustomerAccountId = " & SelectedCustomer.CustomerAccountInfo.CustomerAccountId
                        Await Dataservice.SqlExecute(sql)
                        CustomerAccountBarcodeVisible = False
                    Case "customeraccountbarcodenew"
                    Case "deleteaddressprompt" 'Delete Address Screen Shows With Confirm and Cancel Buttons
                        ' The delete and add prompts both use one panel, which
                        ' adddeleteaddresscancel hides. The OK cases then perform the awaited
                        ' delete or add.
                        ShowDeleteAddressPrompt()
                    Case "addcustomerdetail" 'Add Address Screen Shows With Confirm And Cancel Buttons
                        ShowAddAddressPrompt()
                    Case "adddeleteaddresscancel" 'Cancel Add Or Delete Address Screen
                        AddDeleteAddressVisible = False
                    Case "deleteaddressok"
                        Await DeleteAddress()
                    Case "addaddressok"
                        Await AddAddress()
                End Select

                Return True
            Catch ex As Exception
                ' Any exception from any case is logged and reported as False instead of being
                ' rethrown. This includes a Nothing buttonId failing at ToLower.
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try

        End Function
#End Region

    End Class
End Namespace
