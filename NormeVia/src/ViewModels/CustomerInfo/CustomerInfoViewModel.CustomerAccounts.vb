' Manages customer house accounts on the customer screen. Preset credit limits are read from
' numeric settings, and each preset is shown only when it is positive. Number-pad presses build a
' payment amount. A valid amount is posted as an order, which then opens on the settle screen. A
' new account takes its maximum from the selected preset. The selection resets to 0 whenever
' presets load, and 0 falls back to a default limit.
Imports LormeTia
Imports LormeTia.CoreEnums
Imports LormeTia.DataServiceDTOs
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.CardProcessing
Imports NormeVia.ViewModels.CoreEnums
Imports CommunityToolkit.Mvvm.Input
Imports PosExtensions
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace ViewModels.CustomerInfo
Partial Public Class CustomerInfoViewModel
    Inherits BaseViewModel

    Private Async Function LoadCustomerAccountLimitPresets() As Task
        Try
            CustomerAccountLimit1 = Await GetNumericSetting("CustomerAccountLimit1")
            CustomerAccountLimit2 = Await GetNumericSetting("CustomerAccountLimit2")
            CustomerAccountLimit3 = Await GetNumericSetting("CustomerAccountLimit3")
            CustomerAccountLimit4 = Await GetNumericSetting("CustomerAccountLimit4")

            ' A preset of zero or less stays hidden, so the user can never pick it.
            CustomerAccountLimit1Visible = CustomerAccountLimit1 > 0
            CustomerAccountLimit2Visible = CustomerAccountLimit2 > 0
            CustomerAccountLimit3Visible = CustomerAccountLimit3 > 0
            CustomerAccountLimit4Visible = CustomerAccountLimit4 > 0
            ' Zero matches no preset case in NewCustomerAccount, so it gives the 500 default
            ' unless the user picks a preset.
            SelectedCustomerAccountLimitId = 0
            CustomerAccountLimitPresetsCount()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "LoadCustomerAccountLimitPresets")
        End Try
    End Function

    Private Async Function CustomerAccountPaymentNumberPadButtonClicked(buttonId As String) As Task
        Try
            ' Any press hides an earlier error, so only a failed submit shows it again.
            CustomerAccountPaymentErrorVisible = False
            Select Case buttonId
                Case "100"
                    ' AndAlso makes the numeric comparison run only after IsNumeric passes. For
                    ' example, "12.50" is accepted, while "" or "0" shows the error.
                    If IsNumeric(CustomerAccountPaymentText) AndAlso CustomerAccountPaymentText > 0 Then
                        CustomerAccountPaymentVisible = False
                        Dim model As New SaveCustomerAccountPaymentDTO
                        model.UserId = CurrentUser.UserId
                        model.CustomerId = SelectedCustomer.CustomerId
                        model.CustomerAccountId = SelectedCustomer.CustomerAccountInfo.CustomerAccountId
                        model.Amount = CustomerAccountPaymentText
                        model.RoundFactor = roundFactor
                        model.OrderTypeId = customerAccountPaymentOrderTypeId
                        model.PosStationId = MiscUtilities.GetPosStationId
                        model.CustomerDetailsId = SelectedCustomerDetail.CustomerDetailsId
                        ' The returned order id is kept so the settle screen can load this payment
                        ' order.
                        CustomerAccountPaymentOrderId = Await HttpClient.SaveCustomerAccountPayment(model)
                        Await LoadCustomer(SelectedCustomerDetail.CustomerDetailsId, True)
                        ' The settle screen is reset before the payment order is loaded into it.
                        ' After that, the view switches from customer info to settle.
                        ServiceReferences.SettleScreenRef.StartOver()
                        Await ServiceReferences.SettleScreenRef.LoadOrder(CustomerAccountPaymentOrderId, CurrentUser.UserId, DineOption.TakeOut, False, 0, False, False)
                        ServiceReferences.MainWindowRef.SettleVisible = True
                        ServiceReferences.MainWindowRef.CustomerInfoVisible = False
                    Else
                        CustomerAccountPaymentErrorVisible = True
                    End If

                Case "99"
                    ' Button id 99 clears the amount, and id 88 closes the payment panel without
                    ' saving.
                    CustomerAccountPaymentText = ""

                Case "88"
                    CustomerAccountPaymentVisible = False
                Case Else
                    ' Digits are added only while the text is shorter than NumberPadInputLimit,
                    ' and extra presses are ignored.
                    If Len(CustomerAccountPaymentText) < NumberPadInputLimit Then
                        Dim inputString As String = _CustomerAccountPaymentText & buttonId
                        ' The new text is whatever CurrencyField returns for the appended string,
                        ' not the raw concatenation.
                        CustomerAccountPaymentText = _settleScreenClasses.CurrencyField(inputString, buttonId + 48, False)
                    End If

            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CustomerAccountPaymentNumberPadButtonClicked")
        End Try
    End Function

    Private Async Function NewCustomerAccount() As Task
        Try
            ' The selected limit is kept across the save and reload and restored afterwards. This
            ' way the user's choice still drives MaximumValue.
            Dim prevLimitId = SelectedCustomerAccountLimitId
            Await HttpClient.SaveCustomer(SelectedCustomer)
            Await LoadCustomer(SelectedCustomerDetail.CustomerDetailsId, True)
            SelectedCustomerAccountLimitId = prevLimitId

            Dim account As New CustomerAccount
            With account
                .UserId = CurrentUser.UserId
                .CustomerId = SelectedCustomer.CustomerId
                .Disable = False
                .DateCreated = Now
                ' The account expires customerAccountExpires days from now. For example, 30 gives
                ' a date thirty days after creation.
                .DateExpires = DateAdd(DateInterval.Day, customerAccountExpires, Now)
                .RequireSwipe = False
                .CardSwipe = 0
                .CardBarcode = ""
                Select Case SelectedCustomerAccountLimitId
                    Case 1
                        .MaximumValue = CustomerAccountLimit1
                    Case 2
                        .MaximumValue = CustomerAccountLimit2
                    Case 3
                        .MaximumValue = CustomerAccountLimit3
                    Case 4
                        .MaximumValue = CustomerAccountLimit4
                    Case Else
                        .MaximumValue = 500
                End Select
            End With

            Dim accountCreated As Integer = Await HttpClient.SaveNewCustomerAccount(account)
            ' The customer is reloaded only when the save returns a positive value. The settle
            ' screen's account list is refreshed in every case that reaches it.
            If accountCreated > 0 Then
                NoCustomerAccountVisible = False
                Await LoadCustomer(SelectedCustomerDetail.CustomerDetailsId, True)
            End If

            Await ServiceReferences.SettleScreenRef.LoadCustomerAccounts()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "NewCustomerAccount")
        End Try
    End Function

End Class
End Namespace
