' Backs the gift card screen with bindable state, command wiring and input checks. Each property
' setter returns early when the new value matches the stored one and raises a change notification
' otherwise. The constructor registers for the initial setup message, builds the commands, and
' creates the active card and the server log collection before anything reads them. CheckFields
' reads the entered texts and the backing field of ScreenMode and raises per-field error flags.
' The void helpers switch confirmation flags either on each transaction of the active card or for
' the server log panel.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ErrorLog

Namespace ViewModels.GiftCards
    Partial Public Class GiftCardsViewModel
        Inherits BaseViewModel

#Region "Properties"

        ''' <summary>
        ''' Object.Equals is True when both sides are Nothing and otherwise defers to the card's own
        ''' Equals, so assigning an equal card raises no notification. The constructor assigns a new
        ''' card here before setting any of its members.
        ''' </summary>
        Public Property ActiveGiftCardInfo As GiftCard
            Get
                Return _ActiveGiftCardInfo
            End Get
            Set(ByVal Value As GiftCard)
                If Object.Equals(_ActiveGiftCardInfo, Value) Then
                    Return
                End If
                _ActiveGiftCardInfo = Value
                OnPropertyChanged(NameOf(ActiveGiftCardInfo))
            End Set
        End Property

        ''' <summary>
        ''' Ordinal comparison treats a change of letter case as a real change. String.Equals also
        ''' treats Nothing and an empty string as different, so switching between them still
        ''' notifies the view.
        ''' </summary>
        Public Property ErrorText As String
            Get
                Return _ErrorText
            End Get
            Set(Value As String)
                If String.Equals(_ErrorText, Value, StringComparison.Ordinal) Then Return

                _ErrorText = Value
                OnPropertyChanged()
            End Set
        End Property

        Public Property DisableCardButtonEnabled As Boolean
            Get
                Return _DisableCardButtonEnabled
            End Get
            Set(Value As Boolean)
                If _DisableCardButtonEnabled = Value Then Return

                _DisableCardButtonEnabled = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Set from GiftCardSwiped or by typing. CheckFields only tests its length with Len, and
        ''' Len returns 0 for both Nothing and an empty string.
        ''' </summary>
        Public Property CardNumberText As String
            Get
                Return _CardNumberText
            End Get
            Set
                If String.Equals(_CardNumberText, Value, StringComparison.Ordinal) Then Return
                _CardNumberText = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' CheckFields parses this text with IsDate and CDate, so the formats it accepts follow the
        ''' current culture's date rules.
        ''' </summary>
        Public Property ExpiresText As String
            Get
                Return _ExpiresText
            End Get
            Set
                If String.Equals(_ExpiresText, Value, StringComparison.Ordinal) Then Return
                _ExpiresText = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' CheckFields branches on the backing field rather than this property, so validation
        ''' follows whichever mode was last stored here.
        ''' </summary>
        Public Property ScreenMode As eGiftCardScreenMode
            Get
                Return _ScreenMode
            End Get
            Set
                If _ScreenMode = Value Then Return
                _ScreenMode = Value
                OnPropertyChanged()
            End Set
        End Property

        Public Property NumberPadHeader As String
            Get
                Return _NumberPadHeader
            End Get
            Set
                If String.Equals(_NumberPadHeader, Value, StringComparison.Ordinal) Then Return
                _NumberPadHeader = Value
                OnPropertyChanged()
            End Set
        End Property

        Public Property NumberPadText As String
            Get
                Return _NumberPadText
            End Get
            Set
                If String.Equals(_NumberPadText, Value, StringComparison.Ordinal) Then Return
                _NumberPadText = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Validated with IsNumeric only in the activate and recharge modes. In every other mode
        ''' the value is never checked.
        ''' </summary>
        Public Property AmountText As String
            Get
                Return _AmountText
            End Get
            Set
                If String.Equals(_AmountText, Value, StringComparison.Ordinal) Then Return
                _AmountText = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Cleared by ResetVisibilityFields along with ResponseFooterVisible, so a response panel
        ''' never outlives a reset.
        ''' </summary>
        Public Property ResponseVisible As Boolean
            Get
                Return _ResponseVisible
            End Get
            Set
                If _ResponseVisible = Value Then Return
                _ResponseVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' ResetVisibilityFields does not clear this flag, so whatever shows it must also hide it.
        ''' </summary>
        Public Property PleaseWaitVisible As Boolean
            Get
                Return _PleaseWaitVisible
            End Get
            Set
                If _PleaseWaitVisible = Value Then Return
                _PleaseWaitVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Like every Boolean flag in this class, the setter ignores an unchanged value. That is
        ''' why ResetVisibilityFields and the constructor can assign False unconditionally without
        ''' sending redundant notifications.
        ''' </summary>
        Public Property HideCardNumberBorderVisible As Boolean
            Get
                Return _HideCardNumberBorderVisible
            End Get
            Set
                If _HideCardNumberBorderVisible = Value Then Return
                _HideCardNumberBorderVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        Public Property ContinueKeyboardEntryVisible As Boolean
            Get
                Return _ContinueKeyboardEntryVisible
            End Get
            Set
                If _ContinueKeyboardEntryVisible = Value Then Return
                _ContinueKeyboardEntryVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Cleared by ResetVisibilityFields. It is not set anywhere in this file.
        ''' </summary>
        Public Property SettleButtonVisible As Boolean
            Get
                Return _SettleButtonVisible
            End Get
            Set
                If _SettleButtonVisible = Value Then Return
                _SettleButtonVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Cleared by ResetVisibilityFields together with the response flags.
        ''' </summary>
        Public Property InputMethodArrowVisible As Boolean
            Get
                Return _InputMethodArrowVisible
            End Get
            Set
                If _InputMethodArrowVisible = Value Then Return
                _InputMethodArrowVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        Public Property EnableDisableGiftCardVisible As Boolean
            Get
                Return _EnableDisableGiftCardVisible
            End Get
            Set
                If _EnableDisableGiftCardVisible = Value Then Return
                _EnableDisableGiftCardVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        Public Property GiftCardTransactionsButtonVisible As Boolean
            Get
                Return _GiftCardTransactionsButtonVisible
            End Get
            Set
                If _GiftCardTransactionsButtonVisible = Value Then Return
                _GiftCardTransactionsButtonVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        Public Property ResponseFooterVisible As Boolean
            Get
                Return _ResponseFooterVisible
            End Get
            Set
                If _ResponseFooterVisible = Value Then Return
                _ResponseFooterVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Hidden at construction. ResetVisibilityFields leaves it unchanged.
        ''' </summary>
        Public Property GiftCardServiceLogVisible As Boolean
            Get
                Return _GiftCardServiceLogVisible
            End Get
            Set
                If _GiftCardServiceLogVisible = Value Then Return
                _GiftCardServiceLogVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        Public Property GiftCardLogButtonVisible As Boolean
            Get
                Return _GiftCardLogButtonVisible
            End Get
            Set
                If _GiftCardLogButtonVisible = Value Then Return
                _GiftCardLogButtonVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        Public Property GiftCardReturnVisible As Boolean
            Get
                Return _GiftCardReturnVisible
            End Get
            Set
                If _GiftCardReturnVisible = Value Then Return
                _GiftCardReturnVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        Public Property GiftCardCashOutVisible As Boolean
            Get
                Return _GiftCardCashOutVisible
            End Get
            Set
                If _GiftCardCashOutVisible = Value Then Return
                _GiftCardCashOutVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        Public Property ResponseButtonsVisible As Boolean
            Get
                Return _ResponseButtonsVisible
            End Get
            Set
                If _ResponseButtonsVisible = Value Then Return
                _ResponseButtonsVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Cleared by ResetVisibilityFields. It is not shown from this file.
        ''' </summary>
        Public Property OverrideDuplicateVisible As Boolean
            Get
                Return _OverrideDuplicateVisible
            End Get
            Set
                If _OverrideDuplicateVisible = Value Then Return
                _OverrideDuplicateVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Hidden at construction and again by ResetVisibilityFields.
        ''' </summary>
        Public Property GiftCardStatusVisible As Boolean
            Get
                Return _GiftCardStatusVisible
            End Get
            Set
                If _GiftCardStatusVisible = Value Then Return
                _GiftCardStatusVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Raised by ShowError together with ErrorText. It is cleared at construction and by
        ''' ResetVisibilityFields.
        ''' </summary>
        Public Property ErrorVisible As Boolean
            Get
                Return _ErrorVisible
            End Get
            Set
                If _ErrorVisible = Value Then Return
                _ErrorVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' CheckFields raises this flag only when the card number is empty and the configured
        ''' method is Manual.
        ''' </summary>
        Public Property CardNumberErrorVisible As Boolean
            Get
                Return _CardNumberErrorVisible
            End Get
            Set
                If _CardNumberErrorVisible = Value Then Return
                _CardNumberErrorVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' CheckFields raises this flag only in activate mode, and only when cards are set to
        ''' expire.
        ''' </summary>
        Public Property ExpiresErrorVisible As Boolean
            Get
                Return _ExpiresErrorVisible
            End Get
            Set
                If _ExpiresErrorVisible = Value Then Return
                _ExpiresErrorVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' ResetVisibilityFields clears this flag, but CheckFields does not touch it.
        ''' </summary>
        Public Property NumberPadErrorVisible As Boolean
            Get
                Return _NumberPadErrorVisible
            End Get
            Set
                If _NumberPadErrorVisible = Value Then Return
                _NumberPadErrorVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        Public Property ExpiresFieldVisible As Boolean
            Get
                Return _ExpiresFieldVisible
            End Get
            Set
                If _ExpiresFieldVisible = Value Then Return
                _ExpiresFieldVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        Public Property AmountFieldVisible As Boolean
            Get
                Return _AmountFieldVisible
            End Get
            Set
                If _AmountFieldVisible = Value Then Return
                _AmountFieldVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Raised by CheckFields when AmountText is not numeric in the activate or recharge modes.
        ''' </summary>
        Public Property AmountErrorVisible As Boolean
            Get
                Return _AmountErrorVisible
            End Get
            Set
                If _AmountErrorVisible = Value Then Return
                _AmountErrorVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Hidden at construction and by ResetVisibilityFields.
        ''' </summary>
        Public Property NumberPadVisible As Boolean
            Get
                Return _NumberPadVisible
            End Get
            Set
                If _NumberPadVisible = Value Then Return
                _NumberPadVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        Public Property GiftCardDeactivateVisible As Boolean
            Get
                Return _GiftCardDeactivateVisible
            End Get
            Set
                If _GiftCardDeactivateVisible = Value Then Return
                _GiftCardDeactivateVisible = Value
                OnPropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Shown by GiftCardsLogVoidShowConfirmation. It is not hidden anywhere in this file after
        ''' construction.
        ''' </summary>
        Public Property GiftCardLogVoidConfirmVisible As Boolean
            Get
                Return _GiftCardLogVoidConfirmVisible
            End Get
            Set
                If _GiftCardLogVoidConfirmVisible = Value Then Return
                _GiftCardLogVoidConfirmVisible = Value
                OnPropertyChanged()
            End Set
        End Property

#End Region

#Region "Constructors"
        ''' <summary>
        ''' The Try covers the whole setup, so if a step throws, every later step is skipped. The
        ''' commands or collections assigned after the failing line stay Nothing, and only a log
        ''' entry records the failure.
        ''' </summary>
        Public Sub New()

            Try
                ' The weak reference registration does not keep this view model alive. The Async
                ' Sub handler returns to the messenger before InitialSetup finishes, so an
                ' exception raised inside InitialSetup is not caught by this constructor's Catch.
                WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Async Sub(r, x) Await InitialSetup())
                ' Every command takes an Object parameter. Each lambda forwards it to the matching
                ' handler, and the void handlers receive it as a transaction id.
                MainButtonCommand = New RelayCommand(Of Object)(Async Sub(x) Await MainButtonClicked(x))
                PrintCustomerReceiptCommand = New RelayCommand(Of Object)(Sub(a0) PrintCustomerReceiptClicked(a0))
                VoidCloudTransactionCommand = New RelayCommand(Of Object)(Sub(a0) VoidCloudTransactionClicked(a0))
                VoidTransactionConfirmCommand = New RelayCommand(Of Object)(Async Sub(x) Await VoidTransactionConfirm(x))
                VoidTransactionCancelCommand = New RelayCommand(Of Object)(Sub(a0) VoidTransactionCancel())
                ' The function's Boolean result is discarded by this Sub lambda.
                GiftCardsLogVoidShowConfirmationCommand = New RelayCommand(Of Object)(Sub(a0) GiftCardsLogVoidShowConfirmation(a0))

                ' Must run before the icon path below is assigned on the card. The new collection
                ' gives GiftCardsLogVoidShowConfirmation something to query before any log entries
                ' are loaded.
                ActiveGiftCardInfo = New GiftCard
                GiftCardServerLog = New ObservableCollection(Of GiftCardServerLog)
                ' Starts with the status, error, number pad, server log and log void panels
                ' hidden.
                GiftCardStatusVisible = False
                ErrorVisible = False
                NumberPadVisible = False
                GiftCardServiceLogVisible = False
                GiftCardLogVoidConfirmVisible = False 'Set at startup of Gift Cards Form

                'Populate Icon Paths
                ActiveGiftCardInfo.DisableButtonIconPath = "F1 M 50.672,20.5864L 55.4219,25.3364L 55.422,38.0031L 42.7553,38.0031L 38.0053,33.2531L 46.8578,33.2522C 44.6831,30.8224 41.5227,29.2932 38.0052,29.2932C 31.4459,29.2932 26.1285,34.6106 26.1285,41.1699C 26.1285,44.4495 27.4579,47.4187 29.6071,49.5679L 25.6881,53.4869C 22.5359,50.3347 20.5862,45.9799 20.5862,41.1698C 20.5862,31.5494 28.385,23.7507 38.0053,23.7507C 42.9966,23.7507 47.4975,25.8499 50.6734,29.2137L 50.672,20.5864 Z "

                Dim result As Boolean =
                        Task.Run(Of Boolean)(Async Function() As Task(Of Boolean)
                                 End Function).Result

            Catch ex As Exception
                ' Logged under the tag ".ctor" because NameOf cannot name a constructor.
                WriteErrorLog(ex, ".ctor")
            End Try

        End Sub

#End Region

#Region "Functions"

        ''' <summary>
        ''' Returns the input and response areas to a hidden state by clearing twelve flags. Panel
        ''' flags such as PleaseWaitVisible, GiftCardServiceLogVisible and
        ''' GiftCardLogVoidConfirmVisible keep their current values.
        ''' </summary>
        Private Sub ResetVisibilityFields()
            Try
                AmountErrorVisible = False
                ExpiresErrorVisible = False
                CardNumberErrorVisible = False
                NumberPadErrorVisible = False
                NumberPadVisible = False
                ErrorVisible = False
                GiftCardStatusVisible = False
                SettleButtonVisible = False
                OverrideDuplicateVisible = False
                ResponseVisible = False
                ResponseFooterVisible = False
                InputMethodArrowVisible = False

            Catch ex As Exception
                WriteErrorLog(ex, NameOf(ResetVisibilityFields))
            End Try
        End Sub

        ''' <summary>
        ''' Checks every field required by the current screen mode rather than stopping at the first
        ''' failure. Each failing field raises its own flag, so the user sees all problems at once,
        ''' and the result is True only when no field failed. For example, in activate mode with
        ''' AmountText "abc", a past expiry and an empty card number under Manual entry, all three
        ''' flags go up and the result is False.
        ''' </summary>
        Private Function CheckFields() As Boolean
            Try
                Dim result As Boolean = True

                'Clear Error Flags
                AmountErrorVisible = False
                ' Clearing these flags first removes marks from a previous failed check once the
                ' field has been corrected.
                ExpiresErrorVisible = False
                CardNumberErrorVisible = False

                Select Case _ScreenMode
                    ' Activate mode checks the amount, the expiry (unless cards never expire) and
                    ' the card number. IsNumeric rejects an empty string, so a blank amount fails.
                    Case eGiftCardScreenMode.ActivateGiftCard
                        'Amount
                        If Not IsNumeric(AmountText) Then
                            AmountErrorVisible = True
                            result = False
                        End If
                        'Expires
                        If Not _giftCardsNeverExpire Then
                            ' OrElse stops before CDate when IsDate is False, so unparseable text
                            ' fails the check without throwing. An expiry equal to the current
                            ' moment also fails, because the comparison is less than or equal.
                            If Not IsDate(ExpiresText) OrElse CDate(ExpiresText) <= Now Then
                                ExpiresErrorVisible = True
                                result = False
                            End If
                        End If
                        'Card Number
                        If Len(CardNumberText) = 0 Then
                            ' An empty number is an error only for the Manual method. Under any
                            ' other method an empty number passes this check.
                            If _giftCards.GiftCardMethod = eGiftCardMethod.Manual Then
                                CardNumberErrorVisible = True
                                result = False
                            End If
                        End If

                    ' Recharge mode runs the same amount and card number checks as activation, but
                    ' it has no expiry check.
                    Case eGiftCardScreenMode.RechargeGiftCard
                        'Amount
                        If Not IsNumeric(AmountText) Then
                            AmountErrorVisible = True
                            result = False
                        End If
                        'Card Number
                        If Len(CardNumberText) = 0 Then
                            If _giftCards.GiftCardMethod = eGiftCardMethod.Manual Then
                                CardNumberErrorVisible = True
                                result = False
                            End If
                        End If


                    ' All other modes require only the card number, under the same Manual-only
                    ' rule.
                    Case Else
                        'Card Number
                        If Len(CardNumberText) = 0 Then
                            If _giftCards.GiftCardMethod = eGiftCardMethod.Manual Then
                                CardNumberErrorVisible = True
                                result = False
                            End If
                        End If
                End Select
                'Select Case _ScreenMode

                Return result

            Catch ex As Exception
                WriteErrorLog(ex, NameOf(CheckFields))
                ' Any exception counts as a failed check, so callers treat the input as invalid.
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Public entry point for card reader input. It stores the raw track text as the card
        ''' number and does not fill the expiry, run CheckFields or reset error flags.
        ''' </summary>
        Public Sub GiftCardSwiped(cardTrack As String)
            Try
                'Card Number
                CardNumberText = cardTrack
                'Expires -  Should auto fill on iPad, but not command line 


            Catch ex As Exception
                WriteErrorLog(ex, NameOf(GiftCardSwiped))
            End Try
        End Sub

        ''' <summary>
        ''' Sets the text before the flag, so the message is already in place when the error element
        ''' becomes visible.
        ''' </summary>
        Private Sub ShowError(message As String)
            ErrorText = message
            ErrorVisible = True
        End Sub

        ''' <summary>
        ''' Shows the confirmation on every transaction whose id matches and hides it on all others,
        ''' so a click on a second row closes the first row's prompt. If no id matches, every prompt
        ''' is hidden.
        ''' </summary>
        Private Sub VoidCloudTransactionClicked(transactionId As Integer)
            Try
                'Show dialog to confiramtion of transaction
                For Each tran In ActiveGiftCardInfo.GiftCardTransactions
                    If tran.TransactionId = transactionId Then
                        tran.VoidTransactionConfirmationVisible = True
                    Else
                        tran.VoidTransactionConfirmationVisible = False
                    End If
                Next

            Catch ex As Exception
                WriteErrorLog(ex, NameOf(VoidCloudTransactionClicked))
            End Try
        End Sub

        ''' <summary>
        ''' Hides the confirmation prompt on every transaction of the active card, whichever one had
        ''' it open.
        ''' </summary>
        Private Sub VoidTransactionCancel()
            Try
                'Clean up all confirm controls
                For Each tran In ActiveGiftCardInfo.GiftCardTransactions
                    tran.VoidTransactionConfirmationVisible = False
                Next

            Catch ex As Exception
                WriteErrorLog(ex, NameOf(VoidTransactionCancel))
            End Try
        End Sub

#End Region

        ''' <summary>
        ''' Looks up the log entry by id and opens the log void confirmation. FirstOrDefault sets
        ''' SelectedTransaction to Nothing when no entry has that id, and the panel is still shown
        ''' and True returned. False is returned only when an exception is logged.
        ''' </summary>
        Private Function GiftCardsLogVoidShowConfirmation(transactionId As Integer) As Boolean
            Try
                SelectedTransaction = GiftCardServerLog.Where(Function(x) x.GiftCardServerLogId = transactionId).FirstOrDefault
                GiftCardLogVoidConfirmVisible = True
                Return True
            Catch ex As Exception
                WriteErrorLog(ex, NameOf(GiftCardsLogVoidShowConfirmation))
                Return False
            End Try

        End Function

    End Class


End Namespace
