' Holds the settle screen's bindable state: lists, display text, flags and commands. Each property
' stores a backing field and raises OnPropertyChanged only when the value really changes. Payment
' buttons are built in two passes. LoadPaymentButtonsAll copies Dataservice.TransactionTypes into
' _paymentMethodsAll and PaymentMethodsCurrentUser. LoadPaymentButtonsCurrentUser then rebuilds
' PaymentMethodsCurrentUser from _paymentMethodsAll and sets HasPermission and ButtonVisible per
' tender type from CurrentUser's permissions. Two setters have side effects:
' CreditManualGratuityText recomputes CreditManualTotalText from CurrentOrder.BalanceDue, and
' CustomerAccountsFilterText runs FilterCustomerAccounts, while every routine here catches its
' exceptions and writes them to ErrorLog under its own name.
Imports LormeTia
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports SettingsHelpers
Imports Xamarin.Forms
Imports NormeVia.ViewModels.Base

Namespace ViewModels.Settle
    Partial Public Class SettleScreenViewModel
        Inherits BaseViewModel

#Region "Properties"

#Region "Standard Properties"

        '#### BINDABLE PROPERTY #### 

        Public Property ResponseVoidRowHeight As GridLength
            Get
                Return _ResponseVoidRowHeight
            End Get
            Set(ByVal value As GridLength)
                ' GridLength is compared by value through the default comparer, so assigning a
                ' height equal to the current one returns early and raises no change notification.
                If EqualityComparer(Of GridLength).Default.Equals(_ResponseVoidRowHeight, value) Then
                    Return
                End If
                _ResponseVoidRowHeight = value
                ' The notification is raised only after the field holds the new height, so a
                ' listener reading ResponseVoidRowHeight during the event sees the new value.
                OnPropertyChanged(NameOf(ResponseVoidRowHeight))
            End Set
        End Property

        Public Property CreditManualGratuityText As String
            Get
                Return _creditManualGratuityText
            End Get
            Set(ByVal value As String)
                ' VB string equality treats Nothing and an empty string as equal, so switching
                ' between them returns here without recalculating the total or notifying.
                If _creditManualGratuityText = value Then
                    Return
                End If
                ' The field is updated before the total is derived, because the branch below reads
                ' the field rather than the incoming value.
                _creditManualGratuityText = value
                ' IsNumeric decides the branch: text such as "5" or "2.50" adds its value to the
                ' balance, while empty or non-numeric text such as "abc" falls back to the balance
                ' alone. A negative number such as "-3" is numeric and so lowers the total.
                If IsNumeric(_creditManualGratuityText) Then
                    ' CDbl parses with the current culture, the same rules IsNumeric just
                    ' accepted. For example, text "5" with a BalanceDue of 20 gives 25, which
                    ' FormatCurrency shows as "$25.00" under a US culture.
                    Dim duoProcessingFee = CDbl(_creditManualGratuityText)
                    ' CurrentOrder must be set before any gratuity text arrives; this setter has
                    ' no Try, so an exception here propagates to the caller after the field has
                    ' already been changed.
                    CreditManualTotalText = Microsoft.VisualBasic.Strings.FormatCurrency(duoProcessingFee + CurrentOrder.BalanceDue)
                Else
                    ' For empty or non-numeric gratuity, the total equals the balance due; a
                    ' BalanceDue of 20 shows as "$20.00" under a US culture.
                    CreditManualTotalText = Microsoft.VisualBasic.Strings.FormatCurrency(CurrentOrder.BalanceDue)
                End If

                ' CreditManualTotalText is assigned before this property's change is raised, so a
                ' listener reacting to CreditManualGratuityText already sees the matching total.
                OnPropertyChanged(NameOf(CreditManualGratuityText))
            End Set
        End Property

        Public Property CustomerAccountsFilterText As String
            Get
                Return _customerAccountsFilterText
            End Get
            Set(value As String)
                ' This uses the same Nothing-equals-empty comparison as the other string setters,
                ' so clearing an already empty filter does not run the filter again.
                If (_customerAccountsFilterText = value) Then
                    Return
                End If
                _customerAccountsFilterText = value
                ' The change is raised before FilterCustomerAccounts runs. Filtering then happens
                ' once for each distinct value stored, including empty text.
                OnPropertyChanged(NameOf(CustomerAccountsFilterText))
                'filter customer account list
                FilterCustomerAccounts()
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property CustomerAccountsListAll As List(Of CustomerAccount)
            Get
                Return _CustomerAccountsListAll
            End Get
            Set(ByVal value As List(Of CustomerAccount))
                ' Shared Object.Equals compares List instances by reference. Editing the current
                ' list and assigning it back returns here without notifying, so a new list
                ' instance must be assigned for bound views to refresh.
                If Equals(_CustomerAccountsListAll, value) Then
                    Return
                End If
                _CustomerAccountsListAll = value
                OnPropertyChanged(NameOf(CustomerAccountsListAll))
            End Set
        End Property


        '#### BINDABLE PROPERTY #### 

        Public Property CustomerAccountsListFiltered As List(Of CustomerAccount)
            Get
                Return _CustomerAccountsListFiltered
            End Get
            Set(ByVal value As List(Of CustomerAccount))
                ' CustomerAccountsListFiltered is a plain List, which raises no collection events
                ' of its own, so the view sees a new filtered result only when a different list
                ' instance is assigned here.
                If Equals(_CustomerAccountsListFiltered, value) Then
                    Return
                End If
                _CustomerAccountsListFiltered = value
                ' Bindings are told about the whole list at once; there is no per-item
                ' notification for this property.
                OnPropertyChanged(NameOf(CustomerAccountsListFiltered))
            End Set
        End Property


        '#### BINDABLE PROPERTY #### 

        Public Property ForeignCurrencyList As ObservableCollection(Of ForeignCurrency)
            Get
                Return _ForeignCurrencyList
            End Get
            Set(ByVal value As ObservableCollection(Of ForeignCurrency))
                ' An ObservableCollection reports its own item changes, so this check governs only
                ' swapping the whole collection; assigning the same instance twice raises nothing.
                If Equals(_ForeignCurrencyList, value) Then
                    Return
                End If
                _ForeignCurrencyList = value
                OnPropertyChanged(NameOf(ForeignCurrencyList))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property TransactionsList As ObservableCollection(Of Transaction)
            Get
                Return _TransactionsList
            End Get
            Set(ByVal value As ObservableCollection(Of Transaction))
                ' TransactionsList follows the same rule. Replace the collection to re-point
                ' bindings, or edit it in place and rely on its collection events.
                If Equals(_TransactionsList, value) Then
                    Return
                End If
                _TransactionsList = value
                OnPropertyChanged(NameOf(TransactionsList))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        ''' <summary>
        ''' These are the payment buttons shown for the current user. Each entry carries
        ''' HasPermission and ButtonVisible, which LoadPaymentButtonsCurrentUser sets.
        ''' </summary>
        ''' <summary>
        ''' Every payment method of the store, as LoadPaymentButtonsAll loaded it; the current user's
        ''' list is built from it.
        ''' </summary>
        Public ReadOnly Property PaymentMethodsAll As List(Of TransactionType)
            Get
                ' The list has no setter, so code that refills _paymentMethodsAll has to raise the
                ' change for PaymentMethodsAll itself, as LoadPaymentButtonsAll does.
                Return _paymentMethodsAll
            End Get
        End Property

        Public Property PaymentMethodsCurrentUser As ObservableCollection(Of TransactionType)
            Get
                Return _PaymentMethodsCurrentUser
            End Get
            Set(ByVal value As ObservableCollection(Of TransactionType))
                ' Both load routines assign a fresh collection here. Each rebuild therefore raises
                ' this notification once on assignment, followed by collection events for each
                ' added item.
                If Equals(_PaymentMethodsCurrentUser, value) Then
                    Return
                End If
                _PaymentMethodsCurrentUser = value
                OnPropertyChanged(NameOf(PaymentMethodsCurrentUser))
            End Set
        End Property

#End Region



#Region "Commands"


        '#### BINDABLE PROPERTY #### 

        Public Property MainButtonCommand As ICommand
            Get
                Return _MainButtonCommand
            End Get
            Set(ByVal value As ICommand)
                ' Commands are compared with Object.Equals, which for a command type without its
                ' own equality means reference identity, so reassigning the current instance is
                ' ignored.
                If Equals(_MainButtonCommand, value) Then
                    Return
                End If
                _MainButtonCommand = value
                OnPropertyChanged(NameOf(MainButtonCommand))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property CustomerAccountTransactionNumberPadButtonCommand As ICommand
            Get
                Return _CustomerAccountTransactionNumberPadButtonCommand
            End Get
            Set(ByVal value As ICommand)
                ' Like every command slot here, this only stores and announces the ICommand; what
                ' it executes is decided by whoever assigns it.
                If Equals(_CustomerAccountTransactionNumberPadButtonCommand, value) Then
                    Return
                End If
                _CustomerAccountTransactionNumberPadButtonCommand = value
                OnPropertyChanged(NameOf(CustomerAccountTransactionNumberPadButtonCommand))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property CustomerAccountDetailsCommand As ICommand
            Get
                Return _CustomerAccountDetailsCommand
            End Get
            Set(ByVal value As ICommand)
                If Equals(_CustomerAccountDetailsCommand, value) Then
                    Return
                End If
                _CustomerAccountDetailsCommand = value
                OnPropertyChanged(NameOf(CustomerAccountDetailsCommand))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property CustomerAccountSelectedCommand As ICommand
            Get
                Return _CustomerAccountSelectedCommand
            End Get
            Set(ByVal value As ICommand)
                If Equals(_CustomerAccountSelectedCommand, value) Then
                    Return
                End If
                _CustomerAccountSelectedCommand = value
                OnPropertyChanged(NameOf(CustomerAccountSelectedCommand))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property ForeignCurrencySelectedCommand As ICommand
            Get
                Return _ForeignCurrencySelectedCommand
            End Get
            Set(ByVal value As ICommand)
                If Equals(_ForeignCurrencySelectedCommand, value) Then
                    Return
                End If
                _ForeignCurrencySelectedCommand = value
                OnPropertyChanged(NameOf(ForeignCurrencySelectedCommand))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property TransactionVoidCancelCommand As ICommand
            Get
                Return _TransactionVoidCancelCommand
            End Get
            Set(ByVal value As ICommand)
                If Equals(_TransactionVoidCancelCommand, value) Then
                    Return
                End If
                _TransactionVoidCancelCommand = value
                OnPropertyChanged(NameOf(TransactionVoidCancelCommand))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property TransactionVoidConfirmCommand As ICommand
            Get
                Return _TransactionVoidConfirmCommand
            End Get
            Set(ByVal value As ICommand)
                If Equals(_TransactionVoidConfirmCommand, value) Then
                    Return
                End If
                _TransactionVoidConfirmCommand = value
                OnPropertyChanged(NameOf(TransactionVoidConfirmCommand))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property TransactionVoidCommand As ICommand
            Get
                Return _TransactionVoidCommand
            End Get
            Set(ByVal value As ICommand)
                If Equals(_TransactionVoidCommand, value) Then
                    Return
                End If
                _TransactionVoidCommand = value
                OnPropertyChanged(NameOf(TransactionVoidCommand))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property TransactionCompleteCommand As ICommand
            Get
                Return _TransactionCompleteCommand
            End Get
            Set(ByVal value As ICommand)
                If Equals(_TransactionCompleteCommand, value) Then
                    Return
                End If
                _TransactionCompleteCommand = value
                OnPropertyChanged(NameOf(TransactionCompleteCommand))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property ChequeNumberPadButtonCommand As ICommand
            Get
                Return _ChequeNumberPadButtonCommand
            End Get
            Set(ByVal value As ICommand)
                If Equals(_ChequeNumberPadButtonCommand, value) Then
                    Return
                End If
                _ChequeNumberPadButtonCommand = value
                OnPropertyChanged(NameOf(ChequeNumberPadButtonCommand))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property CustomPaymentNumberPadCommand As ICommand
            Get
                Return _CustomPaymentNumberPadCommand
            End Get
            Set(ByVal value As ICommand)
                If Equals(_CustomPaymentNumberPadCommand, value) Then
                    Return
                End If
                _CustomPaymentNumberPadCommand = value
                OnPropertyChanged(NameOf(CustomPaymentNumberPadCommand))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property CreditManualNumberPadButtonCommand As ICommand
            Get
                Return _CreditManualNumberPadButtonCommand
            End Get
            Set(ByVal value As ICommand)
                If Equals(_CreditManualNumberPadButtonCommand, value) Then
                    Return
                End If
                _CreditManualNumberPadButtonCommand = value
                OnPropertyChanged(NameOf(CreditManualNumberPadButtonCommand))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property IDEntryNumberPadCommand As ICommand
            Get
                Return _IDEntryNumberPadCommand
            End Get
            Set(ByVal value As ICommand)
                If Equals(_IDEntryNumberPadCommand, value) Then
                    Return
                End If
                _IDEntryNumberPadCommand = value
                OnPropertyChanged(NameOf(IDEntryNumberPadCommand))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property ChangePaymentMethodCommand As ICommand
            Get
                Return _ChangePaymentMethodCommand
            End Get
            Set(ByVal value As ICommand)
                If Equals(_ChangePaymentMethodCommand, value) Then
                    Return
                End If
                _ChangePaymentMethodCommand = value
                OnPropertyChanged(NameOf(ChangePaymentMethodCommand))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property AmountTenderedNumberPadButtonCommand As ICommand
            Get
                Return _AmountTenderedNumberPadButtonCommand
            End Get
            Set(ByVal value As ICommand)
                If Equals(_AmountTenderedNumberPadButtonCommand, value) Then
                    Return
                End If
                _AmountTenderedNumberPadButtonCommand = value
                OnPropertyChanged(NameOf(AmountTenderedNumberPadButtonCommand))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property PaymentMethodSelectedCommand As ICommand
            Get
                Return _PaymentMethodSelectedCommand
            End Get
            Set(ByVal value As ICommand)
                If Equals(_PaymentMethodSelectedCommand, value) Then
                    Return
                End If
                _PaymentMethodSelectedCommand = value
                OnPropertyChanged(NameOf(PaymentMethodSelectedCommand))
            End Set
        End Property


#End Region


#Region "Bindable"

        '#### BINDABLE PROPERTY #### 

        Public Property SplitEvenCountText As String
            Get
                Return _SplitEvenCountText
            End Get
            Set(ByVal value As String)
                ' Split-even values are held as display text rather than numbers, so no arithmetic
                ' or validation happens in this setter.
                If (_SplitEvenCountText = value) Then
                    Return
                End If
                _SplitEvenCountText = value
                OnPropertyChanged(NameOf(SplitEvenCountText))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property SplitEvenBalanceDueText As String
            Get
                Return _SplitEvenBalanceDueText
            End Get
            Set(ByVal value As String)
                If (_SplitEvenBalanceDueText = value) Then
                    Return
                End If
                _SplitEvenBalanceDueText = value
                OnPropertyChanged(NameOf(SplitEvenBalanceDueText))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 
        Public Property RecallButtonEnabled As Boolean
            Get
                Return _RecallButtonEnabled
            End Get
            Set(ByVal value As Boolean)
                ' Boolean setters raise a change only on a real flip, so setting
                ' RecallButtonEnabled to its current value fires nothing.
                If _RecallButtonEnabled = value Then
                    Return
                End If
                _RecallButtonEnabled = value
                OnPropertyChanged(NameOf(RecallButtonEnabled))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 
        Public Property CreditManualEnterButtonEnabled As Boolean
            Get
                Return _CreditManualEnterButtonEnabled
            End Get
            Set(ByVal value As Boolean)
                ' The gratuity setter does not touch this flag, so whatever enables the manual
                ' credit Enter button must set it separately.
                If _CreditManualEnterButtonEnabled = value Then
                    Return
                End If
                _CreditManualEnterButtonEnabled = value
                OnPropertyChanged(NameOf(CreditManualEnterButtonEnabled))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property LoyaltyCardInfo As LoyaltyCard
            Get
                Return _LoyaltyCardInfo
            End Get
            Set(ByVal value As LoyaltyCard)
                ' Object.Equals uses LoyaltyCard's own Equals override if it has one, and
                ' reference identity otherwise. Setting Nothing over Nothing returns early, while
                ' replacing a card with Nothing does notify.
                If Equals(_LoyaltyCardInfo, value) Then
                    Return
                End If
                _LoyaltyCardInfo = value
                OnPropertyChanged(NameOf(LoyaltyCardInfo))

            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property CardNumberText As String
            Get
                Return _CardNumberText
            End Get
            Set(ByVal value As String)
                If (_CardNumberText = value) Then
                    Return
                End If
                _CardNumberText = value
                OnPropertyChanged(NameOf(CardNumberText))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property ResponseIconData As String
            Get
                Return _ResponseIconData
            End Get
            Set(ByVal value As String)
                ' The icon data is stored exactly as given; only a different string, with Nothing
                ' and empty treated alike, raises a change.
                If (_ResponseIconData = value) Then
                    Return
                End If
                _ResponseIconData = value
                OnPropertyChanged(NameOf(ResponseIconData))
            End Set
        End Property

        Public Property ResponseFooterText As String
            Get
                Return _ResponseFooterText
            End Get
            Set(ByVal value As String)
                If (_ResponseFooterText = value) Then
                    Return
                End If
                _ResponseFooterText = value
                OnPropertyChanged(NameOf(ResponseFooterText))
            End Set
        End Property

        '#### BINDABLE PROPERTY #### 

        Public Property TransactionResultHeaderText As String
            Get
                Return _TransactionResultHeaderText
            End Get
            Set(ByVal value As String)
                If (_TransactionResultHeaderText = value) Then
                    Return
                End If
                _TransactionResultHeaderText = value
                OnPropertyChanged(NameOf(TransactionResultHeaderText))
            End Set
        End Property


        Public Property ResponseFieldText1 As String
            Get
                Return _ResponseFieldText1
            End Get
            Set(ByVal value As String)
                ' The response field text and value properties come in numbered pairs with
                ' identical setters. Nothing here clears them, so a response that fills fewer
                ' fields leaves the others holding whatever they were last set to.
                If (_ResponseFieldText1 = value) Then
                    Return
                End If
                _ResponseFieldText1 = value
                OnPropertyChanged(NameOf(ResponseFieldText1))
            End Set
        End Property


        Public Property ResponseFieldValue1 As String
            Get
                Return _ResponseFieldValue1
            End Get
            Set(ByVal value As String)
                ' Each value is kept as text, so any number or currency shown here must be
                ' formatted before it is assigned.
                If (_ResponseFieldValue1 = value) Then
                    Return
                End If
                _ResponseFieldValue1 = value
                OnPropertyChanged(NameOf(ResponseFieldValue1))
            End Set
        End Property


        Public Property ResponseFieldText2 As String
            Get
                Return _ResponseFieldText2
            End Get
            Set(ByVal value As String)
                If (_ResponseFieldText2 = value) Then
                    Return
                End If
                _ResponseFieldText2 = value
                OnPropertyChanged(NameOf(ResponseFieldText2))
            End Set
        End Property


        Public Property ResponseFieldValue2 As String
            Get
                Return _ResponseFieldValue2
            End Get
            Set(ByVal value As String)
                If (_ResponseFieldValue2 = value) Then
                    Return
                End If
                _ResponseFieldValue2 = value
                OnPropertyChanged(NameOf(ResponseFieldValue2))
            End Set
        End Property


        Public Property ResponseFieldText3 As String
            Get
                Return _ResponseFieldText3
            End Get
            Set(ByVal value As String)
                If (_ResponseFieldText3 = value) Then
                    Return
                End If
                _ResponseFieldText3 = value
                OnPropertyChanged(NameOf(ResponseFieldText3))
            End Set
        End Property


        Public Property ResponseFieldValue3 As String
            Get
                Return _ResponseFieldValue3
            End Get
            Set(ByVal value As String)
                If (_ResponseFieldValue3 = value) Then
                    Return
                End If
                _ResponseFieldValue3 = value
                OnPropertyChanged(NameOf(ResponseFieldValue3))
            End Set
        End Property


        Public Property ResponseFieldText4 As String
            Get
                Return _ResponseFieldText4
            End Get
            Set(ByVal value As String)
                If (_ResponseFieldText4 = value) Then
                    Return
                End If
                _ResponseFieldText4 = value
                OnPropertyChanged(NameOf(ResponseFieldText4))
            End Set
        End Property


        Public Property ResponseFieldValue4 As String
            Get
                Return _ResponseFieldValue4
            End Get
            Set(ByVal value As String)
                If (_ResponseFieldValue4 = value) Then
                    Return
                End If
                _ResponseFieldValue4 = value
                OnPropertyChanged(NameOf(ResponseFieldValue4))
            End Set
        End Property


        Public Property ResponseFieldText6 As String
            Get
                Return _ResponseFieldText6
            End Get
            Set(ByVal value As String)
                If (_ResponseFieldText6 = value) Then
                    Return
                End If
                _ResponseFieldText6 = value
                OnPropertyChanged(NameOf(ResponseFieldText6))
            End Set
        End Property


        Public Property ResponseFieldValue6 As String
            Get
                Return _ResponseFieldValue6
            End Get
            Set(ByVal value As String)
                If (_ResponseFieldValue6 = value) Then
                    Return
                End If
                _ResponseFieldValue6 = value
                OnPropertyChanged(NameOf(ResponseFieldValue6))
            End Set
        End Property


        Public Property ResponseFieldText7 As String
            Get
                Return _ResponseFieldText7
            End Get
            Set(ByVal value As String)
                If (_ResponseFieldText7 = value) Then
                    Return
                End If
                _ResponseFieldText7 = value
                OnPropertyChanged(NameOf(ResponseFieldText7))
            End Set
        End Property


        Public Property ResponseFieldValue7 As String
            Get
                Return _ResponseFieldValue7
            End Get
            Set(ByVal value As String)
                If (_ResponseFieldValue7 = value) Then
                    Return
                End If
                _ResponseFieldValue7 = value
                OnPropertyChanged(NameOf(ResponseFieldValue7))
            End Set
        End Property


        Public Property ResponseFieldText5 As String
            Get
                Return _ResponseFieldText5
            End Get
            Set(ByVal value As String)
                If (_ResponseFieldText5 = value) Then
                    Return
                End If
                _ResponseFieldText5 = value
                OnPropertyChanged(NameOf(ResponseFieldText5))
            End Set
        End Property


#End Region

#End Region

#Region "Sub routines and functions"

        Private Sub ChangePaymentMethodSelected()
            Try
                ' This only delegates to HideAllExceptPaymentMethods, which already logs its own
                ' exceptions, so this Try is a second layer that catches nothing from the panel
                ' setters themselves.
                HideAllExceptPaymentMethods()


            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, "ChangePaymentMethodSelected")
            End Try
        End Sub

        ''' <summary>
        ''' Resets the screen to the payment-method choice. PaymentMethodsVisible and
        ''' OrderSummaryVisible become True, and every other panel flag listed here becomes False,
        ''' including the response, please-wait and waiting-for-device overlays.
        ''' </summary>
        Private Sub HideAllExceptPaymentMethods()
            Try
                ' The assignments run in order. If one of these setters throws, the catch logs it
                ' and the later flags keep their previous values, so later panels can stay
                ' visible.
                CustomerAccountsVisible = False
                CustomerAccountTransactionVisible = False
                PaymentMethodsVisible = True
                OrderSummaryVisible = True
                ForeignCurrencyVisible = False
                TransactionsVisible = False
                ForeignExchangeCompleteVisible = False
                GiftCardCompleteVisible = False
                AccountSummaryVisible = False
                AmountTenderedVisible = False
                CreditManualVisible = False
                EnterIDVisible = False
                CustomPaymentMethodVisible = False
                ChequeVisible = False
                FinishUpVisible = False
                NETePayGiftCardMethodVisible = False
                ResponseVisible = False
                PleaseWaitVisible = False
                WaitingForDeviceVisible = False
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, "HideAllExceptPaymentMethods")
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds both payment lists from Dataservice.TransactionTypes in data-service order,
        ''' marking each entry HasPermission True. It must run before LoadPaymentButtonsCurrentUser,
        ''' which reads _paymentMethodsAll.
        ''' </summary>
        Private Sub LoadPaymentButtonsAll()
            'Load Payment Methods
            Try
                ' Both collections are replaced rather than cleared, so a second call starts empty
                ' instead of duplicating entries. The property setter notifies for the new
                ' PaymentMethodsCurrentUser straight away.
                _paymentMethodsAll = New List(Of TransactionType)
                PaymentMethodsCurrentUser = New ObservableCollection(Of TransactionType)

                ' If Dataservice.TransactionTypes holds three types, both lists end with those
                ' three in the same order, each added once.
                For Each tempTransactionType In Dataservice.TransactionTypes
                    ' Every type starts as permitted here; restricting by user happens only when
                    ' LoadPaymentButtonsCurrentUser runs afterwards.
                    tempTransactionType.HasPermission = True
                    '******************************************************************************
                    'add the transaction type to the allpaymentmethods collection
                    _paymentMethodsAll.Add(tempTransactionType)
                    '******************************************************************************
                    'add the transactions to the paymentmethodscurrentuser collection
                    PaymentMethodsCurrentUser.Add(tempTransactionType)
                    '******************************************************************************
                Next


                ' _paymentMethodsAll has no setter to notify, so this explicit call is what
                ' refreshes bindings to PaymentMethodsAll. An exception in the loop skips both
                ' calls and leaves partial lists in place.
                OnPropertyChanged(NameOf(PaymentMethodsAll))
                ' This is raised again after the loop even though the setter notified at
                ' assignment, so bindings that do not watch collection events also pick up the
                ' filled list.
                OnPropertyChanged(NameOf(PaymentMethodsCurrentUser))
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, "LoadPaymentButtonsAll")
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds the current user's buttons from _paymentMethodsAll, setting HasPermission from
        ''' CurrentUser.CurrentPermission and ButtonVisible for each tender type. Every entry is
        ''' added whatever its flags, so hiding or disabling a button is left to bindings on those
        ''' flags.
        ''' </summary>
        Private Sub LoadPaymentButtonsCurrentUser()
            'Load Payment Methods
            Try
                ' A new collection is assigned before the loop. If _paymentMethodsAll is Nothing
                ' or CurrentUser cannot be read, the exception is logged and the screen keeps an
                ' empty or partly filled list.
                PaymentMethodsCurrentUser = New ObservableCollection(Of TransactionType)


                For Each tempTransactionType In _paymentMethodsAll
                    'Add the transaction types to the paymentMethodsCurrentUser collection
                    If tempTransactionType.TransactionTypeId = PosExtensions.eTransactionType.TenderType_Cash Then
                        ' GetValueOrDefault turns an unset permission into False, so a user whose
                        ' AllowCashSale is Nothing still gets the cash entry, marked without
                        ' permission.
                        tempTransactionType.HasPermission = CurrentUser.CurrentPermission.AllowCashSale.GetValueOrDefault()
                        tempTransactionType.ButtonVisible = LocalPaymentMethodEnabled("CASH")
                    ElseIf tempTransactionType.TransactionTypeId = PosExtensions.eTransactionType.TenderType_CreditCardUS Or
                    tempTransactionType.TransactionTypeId = PosExtensions.eTransactionType.TenderType_CreditCardCanadian Or
                    tempTransactionType.TransactionTypeId = PosExtensions.eTransactionType.TenderType_CreditCardOT Then
                        tempTransactionType.HasPermission = CurrentUser.CurrentPermission.AllowCreditCardSale.GetValueOrDefault()
                        tempTransactionType.ButtonVisible = LocalPaymentMethodEnabled("CREDIT")
                    ElseIf tempTransactionType.TransactionTypeId = PosExtensions.eTransactionType.TenderType_Room Then
                        tempTransactionType.HasPermission = CurrentUser.CurrentPermission.AllowRoomCharge.GetValueOrDefault()
                        tempTransactionType.ButtonVisible = LocalPaymentMethodEnabled("ROOM")
                    ElseIf tempTransactionType.TransactionTypeId = PosExtensions.eTransactionType.TenderType_HouseAccount Then
                        tempTransactionType.HasPermission = CurrentUser.CurrentPermission.AllowHouseAccounts.GetValueOrDefault()
                        tempTransactionType.ButtonVisible = LocalPaymentMethodEnabled("HOUSE")
                    ElseIf tempTransactionType.TransactionTypeId = PosExtensions.eTransactionType.TenderType_GiftCard Or
                    tempTransactionType.TransactionTypeId = PosExtensions.eTransactionType.TenderType_SouthernGiftCard Then
                        ' Both gift card tender types share AllowGiftCards and the "GIFTCARD" key,
                        ' so they are always permitted or denied together.
                        tempTransactionType.HasPermission = CurrentUser.CurrentPermission.AllowGiftCards.GetValueOrDefault()
                        tempTransactionType.ButtonVisible = LocalPaymentMethodEnabled("GIFTCARD")
                    ElseIf tempTransactionType.TransactionTypeId = PosExtensions.eTransactionType.TenderType_Check Then
                        ' Checks are gated by AllowSettle rather than by a cheque-specific flag,
                        ' and they use the "BANKCHECK" key.
                        tempTransactionType.HasPermission = CurrentUser.CurrentPermission.AllowSettle.GetValueOrDefault()
                        tempTransactionType.ButtonVisible = LocalPaymentMethodEnabled("BANKCHECK")

                    Else
                        ' Any type not matched above falls under AllowCustomPaymentMethod and is
                        ' marked visible directly, without calling LocalPaymentMethodEnabled.
                        tempTransactionType.HasPermission = CurrentUser.CurrentPermission.AllowCustomPaymentMethod.GetValueOrDefault()
                        tempTransactionType.ButtonVisible = True
                    End If

                    PaymentMethodsCurrentUser.Add(tempTransactionType)
                Next

                ' This is re-raised after filling, as in LoadPaymentButtonsAll, for bindings that
                ' react only to property changes.
                OnPropertyChanged(NameOf(PaymentMethodsCurrentUser))
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, "LoadPaymentButtonsCurrentUser")
            End Try

        End Sub

        ''' <summary>
        ''' Takes the key chosen in LoadPaymentButtonsCurrentUser. As written, it returns True for
        ''' every key, both normally and after logging an exception, so ButtonVisible ends up True
        ''' for every tender type it is asked about.
        ''' </summary>
        Private Function LocalPaymentMethodEnabled(paymentMethod As String) As Boolean
            Try


                Return True
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, "LocalPaymentMethodEnabled")
                ' Returning True from the catch means a failure here leaves the payment button
                ' visible rather than hiding it.
                Return True
            End Try
        End Function

#End Region

    End Class
End Namespace
