' Holds the bindable state for the card-payment screen's number pads, result panel and fee
' settings, along with the constructor and a few helpers that move the view between panels. Every
' property follows one pattern: the setter returns early when the new value equals the stored one,
' and otherwise stores it and raises a change notification, so bound views refresh only on real
' changes. The constructor wires commands to handler methods, creates the working collections and
' request objects, hides the panels, applies default result-panel styling and then runs
' InitialSetup. InitialSetup also reruns whenever a ViewModelInitialSetupMessage arrives.
' ChargeAmountNumberPadClicked flips visibility flags to move the user from the amount pad to the
' next step, while HideAllScreens and ResetVisibilityFields return the view to a blank state.
Imports System.Collections.ObjectModel
Imports System.IO
Imports LormeTia
Imports LormeTia.Enums
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers
Imports PosExtensions
Imports Microsoft.VisualBasic

Namespace ViewModels.CreditCards
Partial Public Class CreditCardsViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Path geometry string whose only use in this file is in the constructor, where it becomes
    ''' ResponseBalanceDueIconData.
    ''' </summary>
    Const AlertIcon As String = "M306.4,90C137.2,90,0,227.2,0,396.4s137.2,306.4,306.4,306.4s306.4-137.2,306.4-306.4S475.7,90,306.4,90z M340.4,573.2  c-9.6,9.6-21.8,13.9-34.8,13.9s-25.2-4.4-34.8-13.9c-9.6-9.6-14.8-20.9-14.8-34c0-12.2,5.2-24.4,14.8-34  c9.6-9.6,21.8-14.8,34.8-14.8c13.9,0,25.2,5.2,34.8,14.8c9.6,9.6,14.8,20.9,14.8,34C355.2,552.3,350,563.6,340.4,573.2z   M352.6,282.4c-2.6,13.1-6.1,26.1-8.7,40c-4.4,14.8-8.7,33.1-13.1,54.8c-4.4,21.8-9.6,49.6-14.8,82.7h-20  c-5.2-33.1-10.4-60.1-14.8-82.7c-4.4-22.6-8.7-40.9-12.2-55.7c-3.5-15.7-7-29.6-9.6-40.9c-2.6-11.3-3.5-20.9-3.5-27.9  c-0.9-13.9,4.4-25.2,14.8-34c10.4-9.6,21.8-13.9,35.7-13.9c13.9,0,26.1,4.4,35.7,13.9c9.6,9.6,14.8,20.9,14.8,34  C356.9,259.8,355.2,269.3,352.6,282.4z"
    ''' <summary>
    ''' Path data that the constructor assigns to ResponseIconData as the default result-panel icon,
    ''' alongside the "APPROVED" header and the dark green background.
    ''' </summary>
    Const ResponseIconCheckMark As String = "M377.604,214.733c-46.756,0-84.659,37.903-84.659,84.658c0,46.756,37.903,84.66,84.659,84.66 s84.659-37.904,84.659-84.66C462.263,252.636,424.359,214.733,377.604,214.733z M363.2,344.992l-39.997-40.008l17.03-17.035 l22.967,22.973l53.021-53.021l17.038,17.027L363.2,344.992z M424.655,182.116H49.737V157.95c0-16.568,13.432-30,30-30h314.918 c16.568,0,30,13.432,30,30V182.116z M296.527,380.467c-21.656-21.656-33.583-50.449-33.583-81.076 c0-24.225,7.47-47.301,21.308-66.608H49.737v120.167c0,16.568,13.432,30,30,30h219.358 C298.23,382.135,297.371,381.311,296.527,380.467z M167.405,331.949H95.737v-19h71.668V331.949z M227.905,292.449H95.737v-19 h132.168V292.449z "

#Region "Fields / Properties"


#Region "Datacap Integration Fields"

    ''' <summary>
    ''' Visibility of the ID entry pad; as with every property here, assigning the value it already
    ''' holds raises no notification.
    ''' </summary>
    Public Property IDEntryNumberPadVisible As Boolean
        Get
            Return _IDEntryNumberPadVisible
        End Get
        Set(value As Boolean)
            If _IDEntryNumberPadVisible = value Then Return
            _IDEntryNumberPadVisible = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The constructor creates this request object once. The guard uses the shared Equals, so
    ''' assigning an object that compares equal to the current one is ignored and raises no
    ''' notification.
    ''' </summary>
    Public Property DataCapRequest As DatacapRequest
        Get
            Return Me._DataCapRequest
        End Get
        Set(value As DatacapRequest)
            If Equals(Me._DataCapRequest, value) Then Return
            Me._DataCapRequest = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Digit presses in ChargeAmountNumberPadClicked bypass this setter: they write the backing
    ''' field and then raise the notification by name. Only the clear key goes through here. The
    ''' comparison is ordinal, so any character difference counts as a change.
    ''' </summary>
    Public Property ChargeAmountNumberPadText As String
        Get
            Return _ChargeAmountNumberPadText
        End Get
        Set(value As String)
            If String.Equals(_ChargeAmountNumberPadText, value, StringComparison.Ordinal) Then Return
            _ChargeAmountNumberPadText = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The constructor fills this with DuplicateTransactionMessage converted to upper case.
    ''' </summary>
    Public Property ResponseFooterText As String
        Get
            Return _ResponseFooterText
        End Get
        Set(value As String)
            If String.Equals(_ResponseFooterText, value, StringComparison.Ordinal) Then Return
            _ResponseFooterText = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' ResetVisibilityFields clears this flag, but HideAllScreens leaves it untouched, so it
    ''' survives a screen hide.
    ''' </summary>
    Public Property OverrideDuplicateVisible As Boolean
        Get
            Return _OverrideDuplicateVisible
        End Get
        Set(value As Boolean)
            If _OverrideDuplicateVisible = value Then Return
            _OverrideDuplicateVisible = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Holds "APPROVED" from the constructor until other code replaces it.
    ''' </summary>
    Public Property TransactionResultHeaderText As String
        Get
            Return _TransactionResultHeaderText
        End Get
        Set(value As String)
            If String.Equals(_TransactionResultHeaderText, value, StringComparison.Ordinal) Then Return
            _TransactionResultHeaderText = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Both ResetVisibilityFields and HideAllScreens set this to False.
    ''' </summary>
    Public Property ResponseVisible As Boolean
        Get
            Return _ResponseVisible
        End Get
        Set(value As Boolean)
            If _ResponseVisible = value Then Return
            _ResponseVisible = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The first of ten label/value pairs, each ResponseFieldTextN matched with
    ''' ResponseFieldValueN. They are declared out of numeric order (5 comes after 7), so locate a
    ''' pair by its name rather than its position when editing.
    ''' </summary>
    Public Property ResponseFieldText1 As String
        Get
            Return _ResponseFieldText1
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText1, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText1 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldValue1 As String
        Get
            Return _ResponseFieldValue1
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue1, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue1 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldText2 As String
        Get
            Return _ResponseFieldText2
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText2, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText2 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldValue2 As String
        Get
            Return _ResponseFieldValue2
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue2, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue2 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldText3 As String
        Get
            Return _ResponseFieldText3
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText3, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText3 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldValue3 As String
        Get
            Return _ResponseFieldValue3
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue3, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue3 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldText4 As String
        Get
            Return _ResponseFieldText4
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText4, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText4 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldValue4 As String
        Get
            Return _ResponseFieldValue4
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue4, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue4 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldText6 As String
        Get
            Return _ResponseFieldText6
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText6, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText6 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldValue6 As String
        Get
            Return _ResponseFieldValue6
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue6, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue6 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldText7 As String
        Get
            Return _ResponseFieldText7
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText7, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText7 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldValue7 As String
        Get
            Return _ResponseFieldValue7
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue7, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue7 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldText5 As String
        Get
            Return _ResponseFieldText5
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText5, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText5 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldValue5 As String
        Get
            Return _ResponseFieldValue5
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue5, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue5 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldText8 As String
        Get
            Return _ResponseFieldText8
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText8, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText8 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldValue8 As String
        Get
            Return _ResponseFieldValue8
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue8, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue8 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldText9 As String
        Get
            Return _ResponseFieldText9
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText9, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText9 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldValue9 As String
        Get
            Return _ResponseFieldValue9
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue9, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue9 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldText10 As String
        Get
            Return _ResponseFieldText10
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldText10, value, StringComparison.Ordinal) Then Return
            _ResponseFieldText10 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ResponseFieldValue10 As String
        Get
            Return _ResponseFieldValue10
        End Get
        Set(value As String)
            If String.Equals(_ResponseFieldValue10, value, StringComparison.Ordinal) Then Return
            _ResponseFieldValue10 = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' A colour held as a plain string, "DarkGreen" by default from the constructor; no conversion
    ''' or validation happens here.
    ''' </summary>
    Public Property ResultsBackgroundColor As String
        Get
            Return _ResultsBackgroundColor
        End Get
        Set(value As String)
            If String.Equals(_ResultsBackgroundColor, value, StringComparison.Ordinal) Then Return
            _ResultsBackgroundColor = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The constructor sets this to "White", to contrast with the default background.
    ''' </summary>
    Public Property ResultsForegroundColor As String
        Get
            Return _ResultsForegroundColor
        End Get
        Set(value As String)
            If String.Equals(_ResultsForegroundColor, value, StringComparison.Ordinal) Then Return
            _ResultsForegroundColor = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Both reset helpers set this to False.
    ''' </summary>
    Public Property CardSwipeVisible As Boolean
        Get
            Return _CardSwipeVisible
        End Get
        Set(value As Boolean)
            If _CardSwipeVisible = value Then Return
            _CardSwipeVisible = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Set True when Enter is pressed on text that IsNumeric rejects. It is cleared at the start of
    ''' every pad press, so it only shows until the next key.
    ''' </summary>
    Public Property ChargeAmountErrorVisible As Boolean
        Get
            Return _ChargeAmountErrorVisible
        End Get
        Set(value As Boolean)
            If _ChargeAmountErrorVisible = value Then Return
            _ChargeAmountErrorVisible = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Hidden by key 88 and by a successful Enter; left visible when Enter fails validation, so the
    ''' user can correct the amount.
    ''' </summary>
    Public Property ChargeAmountNumberPadVisible As Boolean
        Get
            Return _ChargeAmountNumberPadVisible
        End Get
        Set(value As Boolean)
            If _ChargeAmountNumberPadVisible = value Then Return
            _ChargeAmountNumberPadVisible = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ChargeAmountText As String
        Get
            Return _ChargeAmountText
        End Get
        Set(value As String)
            If String.Equals(_ChargeAmountText, value, StringComparison.Ordinal) Then Return
            _ChargeAmountText = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Same guard as DataCapRequest: assigning an order that compares equal is ignored.
    ''' </summary>
    Public Property CurrentOrder As Ticket
        Get
            Return _CurrentOrder
        End Get
        Set(value As Ticket)
            If Equals(_CurrentOrder, value) Then Return
            _CurrentOrder = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Compared with =, so any difference in the Double raises a notification, even a
    ''' rounding-level change produced by a calculation.
    ''' </summary>
    Public Property CreditCardProcessingFees As Double
        Get
            Return _CreditCardProcessingFees
        End Get
        Set(value As Double)
            If _CreditCardProcessingFees = value Then Return
            _CreditCardProcessingFees = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property CreditCardProcessingFeeOnTips As Boolean
        Get
            Return _CreditCardProcessingFeeOnTips
        End Get
        Set(value As Boolean)
            If _CreditCardProcessingFeeOnTips = value Then Return
            _CreditCardProcessingFeeOnTips = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property ProcessingFeeMessage As String
        Get
            Return _ProcessingFeeMessage
        End Get
        Set(value As String)
            If String.Equals(_ProcessingFeeMessage, value, StringComparison.Ordinal) Then Return
            _ProcessingFeeMessage = value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The four gratuity prompt values use identical integer guards; nothing in this file reads
    ''' them, and they are only stored and announced.
    ''' </summary>
    Public Property DatacapGratuityPrompt1 As Integer
        Get
            Return _DatacapGratuityPrompt1
        End Get
        Set(value As Integer)
            If _DatacapGratuityPrompt1 = value Then Return
            _DatacapGratuityPrompt1 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property DatacapGratuityPrompt2 As Integer
        Get
            Return _DatacapGratuityPrompt2
        End Get
        Set(value As Integer)
            If _DatacapGratuityPrompt2 = value Then Return
            _DatacapGratuityPrompt2 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property DatacapGratuityPrompt3 As Integer
        Get
            Return _DatacapGratuityPrompt3
        End Get
        Set(value As Integer)
            If _DatacapGratuityPrompt3 = value Then Return
            _DatacapGratuityPrompt3 = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property DatacapGratuityPrompt4 As Integer
        Get
            Return _DatacapGratuityPrompt4
        End Get
        Set(value As Integer)
            If _DatacapGratuityPrompt4 = value Then Return
            _DatacapGratuityPrompt4 = value
            OnPropertyChanged()
        End Set
    End Property
#End Region

#End Region

    Public Sub New()
        Try
            ' Registers through the weak-reference messenger, so the registration does not keep
            ' this view model alive. Each ViewModelInitialSetupMessage reruns InitialSetup, in
            ' addition to the direct call at the end of the constructor.
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Async Sub(r, x)
                                                                                             InitialSetup()
                                                                                         End Sub)

            ' The commands take Object parameters. MainButtonCommand and IDEntryNumberPadCommand
            ' convert theirs with CInt, so a parameter that cannot become an Integer fails when
            ' the command executes, not here.
            ChargeAmountNumberPadButtonCommand = New RelayCommand(Of Object)(Sub(x) ChargeAmountNumberPadClicked(x))
            MainButtonCommand = New RelayCommand(Of Object)(Async Sub(x) Await MainButtonClicked(CInt(x)))

            IDEntryNumberPadCommand = New RelayCommand(Of Object)(Async Sub(x) Await IdEntryNumberPadButtonClicked(CInt(x)))
            TransactionSelectedCommand = New RelayCommand(Of Object)(Async Sub(x) TransactionSelected(x))

            VoiceAuthNumberPadButtonCommand = New RelayCommand(Of Object)(Sub(x) VoiceAuthNumberPadClicked(x))
            ' The collections and request objects are created before InitialSetup runs at the end
            ' of the constructor, so they already exist when it starts.
            currentTransactionsList = New List(Of CreditCardTransaction)
            CurrentTransactionsListFiltered = New ObservableCollection(Of CreditCardTransaction)
            DataCapRequest = New DatacapRequest
            CredomaticTransaction = New CredomaticTransaction
            ' Hides the panels first, giving a known starting state before the defaults below are
            ' applied.
            ResetVisibilityFields()
            SignatureSlipButtonSelection = eSignatureSlipType.Sale
            BatchSummary = New BatchSummary
            DatacapBatchSummary = New DatacapBatchSummary

            IDEntryHeaderText = String.Empty
            IDEntryTopHeaderText = String.Empty

            ' Default result-panel look: a green background, white text, the "APPROVED" header
            ' with the check-mark icon, and the alert icon on a red balance-due background. These
            ' values stay until later code replaces them.
            ResultsBackgroundColor = "DarkGreen"
            ResponseBalanceDueBackground = "Red"
            ResponseBalanceDueIconData = AlertIcon
            ResultsForegroundColor = "White"
            TransactionResultHeaderText = "APPROVED"
            ResponseIconData = ResponseIconCheckMark
            ResponseFooterVisible = True
            ResponseFooterText = UCase(DuplicateTransactionMessage)

            ' Runs last, after every field above has been initialised.
            InitialSetup()

        Catch ex As Exception
            ' Exceptions are logged and swallowed, so construction still completes, possibly with
            ' the remaining fields left unset.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#Region "Methods"

    ''' <summary>
    ''' Sets twenty visibility flags to False. Unlike HideAllScreens, this includes the manager and
    ''' sale button rows, the duplicate override, the bar tab presets, the balance-due notice and
    ''' both error flags. It does not touch the response field texts.
    ''' </summary>
    Private Sub ResetVisibilityFields()
        Try
            SignatureSlipTypeButtonsVisible = False
            ChargeAmountNumberPadVisible = False
            ChargeAmountErrorVisible = False
            CardSwipeVisible = False
            ResponseVisible = False
            OverrideDuplicateVisible = False
            IDEntryNumberPadVisible = False
            IDEntryNumberPadErrorVisible = False
            IDEntryConfirmationVisible = False
            PleaseWaitVisible = False
            ManagerButtonsVisible = False
            SaleButtonsVisible = False
            TransactionLogVisible = False
            TransactionsListVisible = False
            VoidSaleMessageVisible = False
            VoiceAuthNumberPadVisible = False
            RefundMethodVisible = False
            ResponseBalanceDueVisible = False
            BarTabPresetsVisible = False
            BatchSummaryVisible = False

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub BatchSettlement()
    End Sub

    ''' <summary>
    ''' Handles one key of the charge-amount pad. 99 empties the text, 88 hides the pad, 100 commits
    ''' the amount, and any other id is treated as a digit to append. On commit, text that IsNumeric
    ''' accepts is converted with CDbl into ChargeAmount, and the current manager function decides
    ''' which panel comes next. Text that fails the check, including empty text, shows the error
    ''' flag instead and leaves the pad open.
    ''' </summary>
    Private Sub ChargeAmountNumberPadClicked(buttonId As Integer)
        Try
            ' Any key press first hides the error left by a previous failed Enter.
            ChargeAmountErrorVisible = False
            Select Case buttonId
                Case 99
                    ChargeAmountNumberPadText = String.Empty
                    OnPropertyChanged("ChargeAmountNumberPadText")
                Case 88
                    'Clear number pad from screen
                    ChargeAmountNumberPadVisible = False
                Case 100
                    'Enter clicked
                    If IsNumeric(ChargeAmountNumberPadText) = True Then
                        ChargeAmountNumberPadVisible = False
                        ' ChargeAmount is stored before the branching, so every numeric commit
                        ' records the amount, even when no manager branch below matches.
                        Me.ChargeAmount = CDbl(ChargeAmountNumberPadText)

                        If ManagerButtonsVisible = True Then
                            ' With the manager row showing, a gratuity amount is written to the
                            ' active transaction and the ID confirmation step opens.
                            If ManagerFunction = eManagerFunction.AddGratuity Then
                                ActiveCreditCardTransaction.Gratuity = CDbl(ChargeAmountNumberPadText)
                                IDEntryConfirmationVisible = True
                            ElseIf ManagerFunction = eManagerFunction.Refund Then
                                ' A card-swipe refund starts from a new transaction with OrderId
                                ' 0, so it is not tied to an existing order. Other refund methods
                                ' keep the transaction already selected and only overwrite its
                                ' TxAmount.
                                If refundMethod = eRefundMethod.CardSwipe Then
                                    ActiveCreditCardTransaction = New CreditCardTransaction
                                    ActiveCreditCardTransaction.OrderId = 0
                                End If

                                RefundMethodVisible = False
                                IDEntryConfirmationVisible = True
                                ActiveCreditCardTransaction.TxAmount = CDbl(ChargeAmountNumberPadText)
                            End If
                        ElseIf ManagerFunction = eManagerFunction.VoiceAuth Then
                            IDEntryConfirmationVisible = True
                        End If
                    Else
                        ChargeAmountErrorVisible = True
                        Exit Sub
                    End If

                Case Else

                    ' Only add a number if the number of characters in the number pad string is less than the number pad input limit
                    If Len(_ChargeAmountNumberPadText) < NumberPadInputLimit Then
                        ' Example: with "12" shown and key 5 pressed, tempString becomes "125"
                        ' before it is handed on.
                        Dim tempString As String = _ChargeAmountNumberPadText & buttonId.ToString
                        ' For ids 0 to 9, buttonId + 48 is the ASCII code of that digit character;
                        ' key 5 gives 53, which is '5'. The result of CurrencyField is written to
                        ' the backing field, so the setter's notification does not fire and is
                        ' raised explicitly below.
                        _ChargeAmountNumberPadText = _settleScreenClasses.CurrencyField(tempString, buttonId + 48, False)
                    End If
                    OnPropertyChanged("ChargeAmountNumberPadText")
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hides thirteen working panels after clearing the response fields. It leaves the manager and
    ''' sale button rows, bar tab presets, balance-due notice, duplicate override and error flags as
    ''' they were, so those stay on screen after the call.
    ''' </summary>
    Private Sub HideAllScreens()
        Try
            ClearResponseFields()
            SignatureSlipTypeButtonsVisible = False
            BatchSummaryVisible = False
            RefundMethodVisible = False
            ResponseVisible = False
            ChargeAmountNumberPadVisible = False
            CardSwipeVisible = False
            IDEntryNumberPadVisible = False
            IDEntryConfirmationVisible = False
            TransactionLogVisible = False
            TransactionsListVisible = False
            PleaseWaitVisible = False
            VoidSaleMessageVisible = False
            VoiceAuthNumberPadVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the whole credit card log into TransactionLogText in a single read. The file name is
    ''' appended directly to the folder string, so the value from CCLogFolder must supply any
    ''' trailing separator.
    ''' </summary>
    Private Sub LoadTransactionLog()
        Try
            Dim logFile = CreditCardsLog.CCLogFolder() + "creditcards.log"
            ' Cleared before the existence check, so a missing file shows empty text rather than
            ' the text from a previous load.
            TransactionLogText = String.Empty
            If File.Exists(logFile) Then
                Using sr As New StreamReader(logFile)
                    ' ReadToEnd holds the entire file in memory and assigns it in one step, so a
                    ' large log becomes a single large string.
                    Dim line = sr.ReadToEnd()
                    TransactionLogText = line
                End Using
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A read failure resets the text to empty after logging it, so the view shows no log
            ' rather than stale content.
            TransactionLogText = String.Empty
        End Try
    End Sub

#End Region

End Class
End Namespace
