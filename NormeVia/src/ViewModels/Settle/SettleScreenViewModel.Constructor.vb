' Builds and resets the view model behind the settle screen, where payment for the current order
' is taken. The constructor binds each UI command to its async handler and sets the default panel
' state. It subscribes InitialSetup to setup messages and also runs it once, synchronously, before
' returning. StartOver brings the screen back to payment-method selection. SetPresetsButtonText
' labels the quick-amount buttons with a currency symbol. GiftCertificateTransactionProcess
' charges the tendered amount (at most the balance due), saves it, reloads the order and shows the
' finish-up panel.
Option Explicit On
Imports LormeTia
Imports System.Timers
Imports System.Collections.ObjectModel
Imports PosExtensions
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Globalization
Imports Newtonsoft.Json
Imports Xamarin.Forms
Imports SettingsHelpers
Imports System.Diagnostics
Imports System.ComponentModel
Imports System.Net.NetworkInformation
Imports CommunityToolkit.Mvvm
Imports CommunityToolkit.Mvvm.Input
Imports System.Windows.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports CloudClient
Imports PosExtensions.PosExtensions

Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
        Inherits ViewModels.Base.BaseViewModel


    ''' <summary>
    ''' Any exception inside the Try is logged rather than rethrown, so the object is still created;
    ''' assignments after the failing statement do not run.
    ''' </summary>
    Public Sub New()

        Try

            ' Each ViewModelInitialSetupMessage re-runs InitialSetup. The handler is an Async Sub,
            ' so its exceptions do not reach this constructor's Catch.
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me,
                    Async Sub(r, x) Await InitialSetup())

            LoyaltyCardInfo = New LoyaltyCard
            ' Each RelayCommand(Of Object) starts its async handler and returns without waiting
            ' for it. Commands wrapped in CInt need a numeric CommandParameter, or a string that
            ' converts to a number; otherwise the lambda throws InvalidCastException.
            MainButtonCommand = New RelayCommand(Of Object)(Async Sub(x) Await MainButtonClicked(x))
            ForeignCurrencySelectedCommand = New RelayCommand(Of Object)(Sub(x) ForeignCurrencyButtonClicked(CInt(x)))
            TransactionVoidCancelCommand = New RelayCommand(Of Object)(Async Sub(x) Await TransactionVoidCancelClicked(x))
            TransactionVoidConfirmCommand = New RelayCommand(Of Object)(Async Sub(x) Await TransactionVoidConfirmClicked(CInt(x)))
            TransactionVoidCommand = New RelayCommand(Of Object)(Async Sub(x) Await TransactionVoidClicked(CInt(x)))
            TransactionCompleteCommand = New RelayCommand(Of Object)(Async Sub(x) Await TransactionCompleteClicked(CInt(x)))
            ChequeNumberPadButtonCommand = New RelayCommand(Of Object)(Async Sub(x) Await ChequeNumberPadClicked(CInt(x)))
            CreditManualNumberPadButtonCommand = New RelayCommand(Of Object)(Async Sub(x) Await ManualCreditNumberPadClicked(CInt(x)))
            CustomPaymentNumberPadCommand = New RelayCommand(Of Object)(Async Sub(x) Await CustomPaymentNumberPadClicked(CInt(x)))
            IDEntryNumberPadCommand = New RelayCommand(Of Object)(Async Sub(x) Await IDEntryNumberPadClicked(x))
            ' ChangePaymentMethodSelected is bound directly, so it receives the raw command
            ' parameter with no conversion.
            ChangePaymentMethodCommand = New RelayCommand(Of Object)(AddressOf ChangePaymentMethodSelected)
            PaymentMethodSelectedCommand = New RelayCommand(Of Object)(Async Sub(x) Await PaymentMethodSelected(CInt(x)))
            AmountTenderedNumberPadButtonCommand = New RelayCommand(Of Object)(Async Sub(x) Await AmountTenderedNumberPadButtonClicked(x))
            CustomerAccountDetailsCommand = New RelayCommand(Of Object)(Async Sub(x) Await CustomerAccountDetailsClicked(x))
            CustomerAccountSelectedCommand = New RelayCommand(Of Object)(Sub(x) CustomerAccountSelectedClicked(CInt(x)))
            CustomerAccountTransactionNumberPadButtonCommand = New RelayCommand(Of Object)(Async Sub(x) Await CustomerAccountTransactionNumberPadButtonClicked(x))
            ' The filtered account list starts empty rather than Nothing, so bindings and filters
            ' can use it before any accounts are loaded.
            CustomerAccountsListFiltered = New List(Of CustomerAccount)
            ' A blank Ticket gives summary bindings an object to read before a real order is
            ' loaded into CurrentOrder.
            CurrentOrder = New Ticket
            With CurrentOrder
                .OrderTypeIcon = "M8.037,11.166L14.5,22.359c0.825,1.43,2.175,1.43,3,0l6.463-11.194c0.826-1.429,0.15-2.598-1.5-2.598H9.537C7.886,8.568,7.211,9.737,8.037,11.166z"
                .SummaryHeaderBackground = "Transparent"
            End With
            'Later when it’s time to generate lists of items, instantiate an object of the type ObservableCollection(Of T). 
            'Assign that object to the ItemsSource bindable properties of the BindableLayout, CollectionView, or any other view that generates lists.
            _PaymentMethodsCurrentUser = New ObservableCollection(Of TransactionType)
            ' _paymentMethodsAll is a plain List, while the per-user list above is an
            ' ObservableCollection that the UI can observe.
            _paymentMethodsAll = New List(Of TransactionType)
            _SelectedCustomerAccount = New CustomerAccount
            CloudServiceErrorVisible = False
            CustomerAccountsVisible = False
            CustomerAccountTransactionVisible = False
            CustomerAccountTransactionAmountErrorVisible = False
            CustomerAccountTransactionTotalErrorVisible = False
            CustomerAccountTransactionAmountBackground = "White"
            CustomerAccountTransactionGratuityBackground = "White"
            ' Clears the active customer-account entry field, then refreshes the field backgrounds
            ' to match.
            CustomerAccountTransactionSetActiveElement(Enums.eSettleScreenCustomerAccountTransactionMode.None)
            CustomerAccountTransactionSetTextBackground()

            ' The result panel starts in its approved look, with a green background, a check-mark
            ' icon and dashed placeholders, until a transaction response replaces these values.
            ResultsBackgroundColor = "DarkGreen"
            ResultsForegroundColor = "White"
            ResponseIconData = ResponseIconCheckMark
            TransactionResultHeaderText = "APPROVED"
            ResponseFieldText1 = "--------"
            ResponseFieldValue7 = "--------"
            ' A star row with weight 0 gets no share of the free space, so the void row starts
            ' collapsed.
            Dim Row4 As New GridLength(0, GridUnitType.Star)
            ResponseVoidRowHeight = Row4
            ' Task.Run keeps the awaits inside InitialSetup off the caller's context, so
            ' blocking on Result here cannot deadlock the UI thread. The constructor waits until
            ' the settings are loaded, and any failure arrives wrapped in an AggregateException
            ' that the Catch below logs.
            Dim dataserviceReady As Boolean = Task.Run(Async Function() Await InitialSetup()).Result

        Catch ex As Exception
            Settingshelpers.errorlog.WriteErrorLog(ex)
        End Try
    End Sub


#Region "Properties"

#End Region

    ''' <summary>
    ''' Hides every panel except the payment-method list and clears all cheque, manual-credit, ID
    ''' and tendered-amount entry. SelectedTransactionType is set to Nothing, so the next payment
    ''' starts with no method chosen.
    ''' </summary>
    Public Sub StartOver()

        Try

            HideAllExceptPaymentMethods()
            ChequeSetActiveElement(Enums.eSettleScreenChequeMode.None)
            ChequeSetTextBackground()
            ChequeAmountErrorVisible = False
            NETePayGiftCardMethodVisible = False
            PleaseWaitVisible = False
            WaitingForDeviceVisible = False
            ResponseVisible = False
            OverrideDuplicateVisible = False
            GIFTePayTryAgainVisible = False
            ChequeTotalText = String.Empty
            ChequeGratuityText = String.Empty
            ChequeNumberText = String.Empty
            CreditManualAuthCodeText = String.Empty
            CreditManualGratuityText = String.Empty
            CreditManualTotalText = String.Empty
            IDEnteredText = String.Empty
            SelectedTransactionType = Nothing
            AmountEnteredValue = 0.00
            AmountTenderedText = String.Empty
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The six preset labels are the symbol joined to each preset value, for example "$" and 20
    ''' give "$20". The next-amount caption puts spaces around the symbol.
    ''' </summary>
    Private Sub SetPresetsButtonText(currencySymbol As String)

        Try
            Preset1Text = currencySymbol & Preset1Value
            Preset2Text = currencySymbol & Preset2Value
            Preset3Text = currencySymbol & Preset3Value
            Preset4Text = currencySymbol & Preset4Value
            Preset5Text = currencySymbol & Preset5Value
            Preset6Text = currencySymbol & Preset6Value
            NextCurrencyAmountText = TT_NEXT + " " + currencySymbol + " " + TT_AMOUNT
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Pays the order with the selected gift-certificate transaction type. A failure at any step is
    ''' logged, and FinishUpVisible is left unchanged.
    ''' </summary>
    Private Async Function GiftCertificateTransactionProcess() As Task
        Try
            Dim TransactionTotalAmount As Double = 0
            AmountTenderedCompleteText = $"{TT_AMOUNTTENDERED.ToString()} {_AmountTenderedText.ToString()}"


            ' The tendered text is parsed with NumberStyles.Currency in the current culture, so it
            ' may include a currency symbol. With 20.00 tendered on 15.50 due, change is 4.50 and
            ' shown on red. With 10.00 tendered, no change is due and the theme's dark color is
            ' used.
            If Double.Parse(_AmountTenderedText, NumberStyles.Currency) - CurrentOrder.BalanceDue > 0 Then
                ChangeDueCompleteText = $"{TT_CHANGEDUE} {FormatCurrency(Double.Parse(_AmountTenderedText, NumberStyles.Currency) - CurrentOrder.BalanceDue).ToString()}"
                ChangeDueBackground = "Red"
            Else
                ChangeDueCompleteText = TT_NOCHANGEDUE
                ChangeDueBackground = Dataservice.AppTheme.AppThemeDark.ToString()
            End If

            ' The charged amount is capped at the balance due. Tendering 20.00 on 15.50 records
            ' 15.50, while tendering 10.00 records 10.00. The full tendered value is still passed
            ' to SaveTransaction separately.
            If Double.Parse(_AmountTenderedText, NumberStyles.Currency) > CurrentOrder.BalanceDue Then
                TransactionTotalAmount = CurrentOrder.BalanceDue
            Else
                TransactionTotalAmount = Double.Parse(_AmountTenderedText, NumberStyles.Currency)
            End If

            ' The pole display shows the charged amount, not the tendered amount.
            PoleDisplayOutput(TT_GIFTCERTIFICATE, FormatCurrency(TransactionTotalAmount), False)

            'Process the transaction 
            Dim transstatus = Await HttpClient.SaveTransaction(
            SelectedTransactionType.TransactionTypeId,
            TransactionTotalAmount, 'tranAmout
            Double.Parse(_AmountTenderedText, NumberStyles.Currency),
            0,
            0.0,
            currentorder,
            CurrentUser.CashDrawerAssignment,
            AutoSettleFractionalBalance,
            AutoSettleOrdersWithNoTransactions,
            0, 0.00, 0.00)


            ' A customer receipt is triggered only when the save reports the order as settled; a
            ' partial payment skips it.
            If transstatus.IsSettled Then
                MiscUtilities.ExternalTriggerCustomerReceipt(CurrentOrder.OrderId)
            End If

            ' After the receipt, cash drawer and third-party step, the order is reloaded so
            ' balances reflect the saved payment. A GetOrdersMessage then notifies its recipients,
            ' and the finish-up panel is shown last.
            Await ReceiptCashDrawerThirdParty()
            Await LoadOrder(CurrentOrder.OrderId, CurrentOrder.CashierUserId, CurrentOrder.CashDrawerId, CurrentOrder.QuickServe, 0, False, CurrentOrder.StayOnOrderEntryScreen)
            WeakReferenceMessenger.Default.Send(Of GetOrdersMessage)(New GetOrdersMessage)
            FinishUpVisible = True
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

End Class
End Namespace
