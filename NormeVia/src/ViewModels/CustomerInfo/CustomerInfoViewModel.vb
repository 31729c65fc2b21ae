' Holds the state behind the customer information screen and the helpers that drive its input
' flow. The state covers the backing fields for lists, commands, the selected customer,
' configuration values and screen flags. SetOrderTypeId records the order-type context and decides
' whether the customer-account button shows. SetActiveElementName switches between keyboard and
' phone pad and asks the view to scroll. SelectNextField chooses the next field name, sends it
' back through SetActiveElementName and then notifies listeners. CustomerAccountLimitPresetsCount
' auto-selects a limit preset when exactly one is visible. Each method catches and logs its own
' exceptions, so a failure stops that method's remaining steps but never reaches the caller.
Option Strict On
Option Explicit On
Imports LormeTia
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers


Namespace ViewModels.CustomerInfo
    Partial Public Class CustomerInfoViewModel
        Inherits BaseViewModel

#Region "Variables/Lists"
#Region "Lists/ObservableCollections"

        Private _CustomerTypesList As List(Of CustomerType)
        Private _OrderHistoryList As List(Of OrderWithDetails)
        Private _TaxExemptList As List(Of DescriptionBooleanValuePair)
        Private _CallerIdList As List(Of CallerIDLogInfo)
        Private _CustomerSearchResults As List(Of CustomerSearchResult)
        Private _CustomerDetails As List(Of CustomerDetail)
        Private _DeliveryZonesList As List(Of DeliveryZone)

#End Region

#Region "I_Commands"
#Region "CommandUpdates"

        Private _MainButtonCommand As System.Windows.Input.ICommand
        Private _SelectNextFieldCommand As System.Windows.Input.ICommand
        Private _CallerIdSelectedCommand As System.Windows.Input.ICommand
        Private _ReorderButtonCommand As System.Windows.Input.ICommand
        Private _CustomerResultsButtonCommand As System.Windows.Input.ICommand
        Private _CustomerResultsEditButtonCommand As System.Windows.Input.ICommand
        Private _CustomerAccountPaymentNumberPadButtonCommand As System.Windows.Input.ICommand
        Private _PhoneNumberTypeButtonCommand As System.Windows.Input.ICommand
        Private _PhoneNumberButtonCommand As System.Windows.Input.ICommand
        Private _CustomerInfoButtonClickCommand As System.Windows.Input.ICommand
        Private _DeliveryZoneSelectedCommand As System.Windows.Input.ICommand
        Private _CustomerDetailSelectedCommand As System.Windows.Input.ICommand
        Private _CustomerTypeSelectedCommand As System.Windows.Input.ICommand

#End Region

#End Region

#Region "Objects"
        Private _SelectedCustomer As Customer
        Private _SelectedCustomerDetail As CustomerDetail
#End Region

#Region "Properties"
        Private callerIdMobile As PosExtensions.CallerIdMobile
        Private customerAccountPaymentOrderTypeId As Integer
        Private itemNameLength As Integer
        Private autoCustomerLookupMinimumDigits As Integer
        Private disableAutoCustomerPhoneLookup As Boolean
        Private customerAccountExpires As Integer
        Private roundFactor As Double
        Private orderHistoryRecordLimit As Integer
        Private phoneNumberVerifyLength As Boolean
        Private phoneNumberRequiredLength As Integer
        Private wedgeScannerTerminator As String

#End Region

#Region "XamlVariables"
        Private _DataEntryPhoneNumberErrorVisible As Boolean
        Private _customerSearchFilter As String
        Private _phoneNumberText As String
        Private _customerAccountBarcode As String
        ''' <summary>
        ''' The three user-defined-field flags are read directly by SelectNextField. An enabled flag
        ''' adds that field to the tab cycle after txtEmail. A disabled one ends the cycle there and
        ''' wraps to txtPhone.
        ''' </summary>
        Private _UserDefinedField1Enabled As Boolean
        Private _UserDefinedField2Enabled As Boolean
        Private _UserDefinedField3Enabled As Boolean
        Private _ComposeMessageSubjectEnabled As Boolean
        Private _CustomerAccountsButtonPermission As Boolean
        Private _CustomerAccountsButtonEnabled As Boolean
        Private _IsFromCustomerAccountButton As Boolean
        Private _StartCustomerAccountButtonEnabled As Boolean
        Private _CustomerAccountVisible As Boolean
        Private _LoyaltyCardVisible As Boolean
        Private _RewardsVisible As Boolean
        Private _OrderHistoryVisible As Boolean
        Private _SummaryVisible As Boolean
        Private _PhoneNumberPadEnabled As Boolean
        Private _KeyboardEnabled As Boolean
        Private _InputFieldsVisible As Boolean
        Private _CalledFromOrderEntryScreen As Boolean
        Private _CalledFromCallCenterScreen As Boolean
        Private _CustomerInfoOrdersButton As Boolean
        Private _CustomerInfoReorderButton As Boolean
        Private _CustomerInfoLoyaltyButton As Boolean
        Private _CustomerInfoRewardsButton As Boolean
        Private _CustomerInfoRouteButton As Boolean
        Private _CustomerInfoMapButton As Boolean
        Private _CustomerInfoBlockButton As Boolean
        Private _KeyboardVisible As Boolean
        Private _AddDeleteAddressVisible As Boolean
        Private _AddAddressButtonVisible As Boolean
        Private _DeleteAddressButtonVisible As Boolean
        Private _CustomerInfoAddressLine2 As Boolean
        Private _CustomerInfoAddressLine3 As Boolean
        Private _CustomerInfoAddressNotes As Boolean

        Private _AlternatePhoneText As String
        Private _UserDefinedField1Label As String
        Private _UserDefinedField2Label As String
        Private _UserDefinedField3Label As String
        Private _SendMessageButtonText As String
        Private _EmailSmsButtonIconData As String
        Private _EmailSmsMessageBody As String
        Private _EmailSmsMessageSubject As String
        Private _EmailSmsMessageRecipient As String
        Private _EmailSmsHeader As String
        Private _CurrentUrl As String
        Private _CustomerAccountPaymentText As String
        Private _ContinueButtonText As String

        Private _MapOriginAddress As String

        Private _StateBackground As String
        Private _PhoneNumberBackground As String
        Private _PhoneNumberForeground As String
        Private _AddDeleteAddressPromptText As String

        Private _CustomerAccountPaymentOrderId As Integer
        Private _CustomerAccountLimit1 As Integer
        Private _CustomerAccountLimit2 As Integer
        Private _CustomerAccountLimit3 As Integer
        Private _CustomerAccountLimit4 As Integer
        Private _SelectedCustomerAccountLimitId As Integer
        ''' <summary>
        ''' Written only by SetOrderTypeId in the code shown here.
        ''' </summary>
        Private _OrderTypeId As Integer

        Private _CustomerAccountBarcodeVisible As Boolean
        Private _CustomerImageVisible As Boolean
        Private _SignatureImageVisible As Boolean

        Private _CallerIdPhoneIconVisible As Boolean

        Private _MessageComposeVisible As Boolean

        Private _EmailButtonVisible As Boolean
        Private _CustomerAccountPaymentErrorVisible As Boolean
        Private _CustomerAccountPaymentVisible As Boolean

        Private _CustomerAccountsButtonVisible As Boolean

        Private _CustomerAccountLimit1Visible As Boolean

        Private _CustomerAccountLimit2Visible As Boolean

        Private _CustomerAccountLimit3Visible As Boolean

        Private _CustomerAccountLimit4Visible As Boolean

        Private _NoCustomerAccountVisible As Boolean

        Private _NoLoyaltyCardVisible As Boolean
        Private _PhoneErrorVisible As Boolean
        Private _CustomerLookupVisible As Boolean
        Private _PhoneNumberVisible As Boolean

#End Region


#End Region

#Region "New Code"
        ''' <summary>
        ''' Stores the order type and recomputes the customer-account button state for the current
        ''' user. ContinueButtonText becomes TT_FINISHED when entry came from the customer-account
        ''' button and TT_CONTINUE otherwise. CustomerAccountsButtonEnabled is read here rather than
        ''' set, so it must already hold its final value before this call, or the visibility will be
        ''' stale.
        ''' </summary>
        Public Sub SetOrderTypeId(ByVal orderTypeId As Integer, ByVal isFromCustomerAccountButton As Boolean)

            Try
                _OrderTypeId = orderTypeId
                CustomerAccountsButtonPermission = CurrentUser.CurrentPermission.AllowHouseAccounts.GetValueOrDefault
                ' AllowHouseAccounts is nullable, and GetValueOrDefault turns Nothing into False.
                ' Visibility needs both the enabled flag and the permission. For example, enabled
                ' True with a permission of Nothing gives False, and the button stays hidden.
                CustomerAccountsButtonVisible = (CustomerAccountsButtonEnabled AndAlso CurrentUser.CurrentPermission.AllowHouseAccounts.GetValueOrDefault)
                Me.IsFromCustomerAccountButton = isFromCustomerAccountButton
                ContinueButtonText = If(isFromCustomerAccountButton, TT_FINISHED, TT_CONTINUE)
            Catch ex As Exception
                ' After logging, any assignments not yet reached keep their previous values, so
                ' the button state and caption can be left partly updated.
                ErrorLog.WriteErrorLog(ex, "SetOrderTypeId")
            End Try

        End Sub

#Region "ActiveElement"
        ''' <summary>
        ''' Records which input has focus and makes the keyboard and the phone number pad mutually
        ''' exclusive. Exactly one of them is enabled after each call. Passing "txtPhoneNumber"
        ''' enables the pad and disables the keyboard. Any other name, including "txtPhone", does
        ''' the opposite.
        ''' </summary>
        Public Sub SetActiveElementName(ByVal fieldName As String)
            Try
                ActiveElementName = fieldName
                KeyboardEnabled = fieldName <> "txtPhoneNumber"
                PhoneNumberPadEnabled = fieldName = "txtPhoneNumber"
                ' The scroll message carries no data, so a receiver has to read ActiveElementName
                ' itself. Sending it only after the flags are updated means the receiver sees the
                ' new field and input mode.
                WeakReferenceMessenger.Default.Send(Of ScrollCustomerInfoElementIntoView)(New ScrollCustomerInfoElementIntoView())
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, "SetActiveElementName")
            End Try


        End Sub

        ''' <summary>
        ''' Computes the next field name from the current one. While the message composer is
        ''' visible, it only swaps subject and body, and any other name is left unchanged. While the
        ''' input fields are visible, it walks a fixed order from txtPhone through names, address,
        ''' city, state, postal code, notes and email, then the enabled user-defined fields, and
        ''' wraps back to txtPhone. If neither panel is visible, the name stays the same, but it is
        ''' still re-applied and the message is still sent.
        ''' </summary>
        Private Sub SelectNextField()
            Try
                If MessageComposeVisible Then
                    Select Case ActiveElementName
                        Case "txtMessageSubject"
                            ActiveElementName = "txtMessageBody"
                        Case "txtMessageBody"
                            ActiveElementName = "txtMessageSubject"
                    End Select
                ElseIf InputFieldsVisible Then
                    Select Case ActiveElementName
                        Case "txtPhone"
                            ActiveElementName = "txtLastName"
                        Case "txtLastName"
                            ActiveElementName = "txtFirstName"
                        Case "txtFirstName"
                            ActiveElementName = "txtLocationName"
                        Case "txtLocationName"
                            ActiveElementName = "txtAddressStreetNumber"
                        Case "txtAddressStreetNumber"
                            ActiveElementName = "txtAddressStreet"
                        Case "txtAddressStreet"
                            ActiveElementName = "txtAddressStreet2"
                        Case "txtAddressStreet2"
                            ActiveElementName = "txtAddressStreet3"
                        Case "txtAddressStreet3"
                            ActiveElementName = "txtAddressNotes"
                        Case "txtAddressNotes"
                            ActiveElementName = "txtCity"
                        Case "txtCity"
                            ActiveElementName = "txtState"
                        Case "txtState"
                            ActiveElementName = "txtPostalCode"
                        Case "txtPostalCode"
                            ActiveElementName = "txtNotes"
                        Case "txtNotes"
                            ActiveElementName = "txtEmail"
                        Case "txtEmail"
                            ' Each user-defined field continues the cycle only if the next one is
                            ' enabled. For example, with field 1 enabled and field 2 disabled, the
                            ' path is txtEmail, then txtUserDefinedField1, then txtPhone.
                            ActiveElementName = If(_UserDefinedField1Enabled, "txtUserDefinedField1", "txtPhone")
                        Case "txtUserDefinedField1"
                            ActiveElementName = If(_UserDefinedField2Enabled, "txtUserDefinedField2", "txtPhone")
                        Case "txtUserDefinedField2"
                            ActiveElementName = If(_UserDefinedField3Enabled, "txtUserDefinedField3", "txtPhone")
                        ' Catches txtUserDefinedField3, the end of the cycle, and any name not
                        ' listed, such as "txtPhoneNumber" or an empty name. All of these restart
                        ' at txtPhone.
                        Case Else
                            ActiveElementName = "txtPhone"
                    End Select
                End If
                ' Routing the result through SetActiveElementName, even when the name did not
                ' change, keeps the keyboard and pad flags consistent with it and triggers the
                ' scroll request.
                SetActiveElementName(ActiveElementName)
                ' Sent after the name and flags are final, so listeners handling NextField move
                ' focus to the updated ActiveElementName.
                WeakReferenceMessenger.Default.Send(Of MessengerCustomerInfo)(New MessengerCustomerInfo() With {
                    .MessageType = eMessengerCustomerInfo.NextField
                })
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, "SelectNextField")
            End Try
        End Sub

#End Region

#Region "CustomerAccounts"
        ''' <summary>
        ''' Counts the visible account-limit presets and auto-selects one only when it is the sole
        ''' choice. With zero, two, three or four visible presets, SelectedCustomerAccountLimitId
        ''' keeps whatever value it already had.
        ''' </summary>
        Private Sub CustomerAccountLimitPresetsCount()
            Try
                Dim nonZeroPresets As Integer = 0

                If CustomerAccountLimit1Visible Then
                    nonZeroPresets += 1
                End If
                If CustomerAccountLimit2Visible Then
                    nonZeroPresets += 1
                End If
                If CustomerAccountLimit3Visible Then
                    nonZeroPresets += 1
                End If
                If CustomerAccountLimit4Visible Then
                    nonZeroPresets += 1
                End If

                ' Because the count is exactly 1 here, only one of the following checks can be
                ' true. For example, when only Limit3 is visible, the count is 1 and the selected
                ' id becomes 3.
                If nonZeroPresets = 1 Then
                    If CustomerAccountLimit1Visible Then
                        SelectedCustomerAccountLimitId = 1
                    End If
                    If CustomerAccountLimit2Visible Then
                        SelectedCustomerAccountLimitId = 2
                    End If
                    If CustomerAccountLimit3Visible Then
                        SelectedCustomerAccountLimitId = 3
                    End If
                    If CustomerAccountLimit4Visible Then
                        SelectedCustomerAccountLimitId = 4
                    End If
                End If
            Catch ex As Exception
                ' A failure is only logged, and the selected limit id stays unchanged.
                ErrorLog.WriteErrorLog(ex, "CustomerAccountLimitPresetsCount")
            End Try
        End Sub

#End Region
#End Region


    End Class
End Namespace
