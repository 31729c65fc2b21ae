' Exposes the settable state of the credit card view model: four commands, visibility and enabled
' flags, display strings, integer presets and selections, summary and transaction objects, and a
' filtered transaction collection. Every setter follows the same path: compare the incoming value
' with its backing field, return early when they match, otherwise store the value and then call
' OnPropertyChanged with the property's own name. How values are compared depends on the type:
' Object.Equals for object types, ordinal String.Equals for text, and the = operator for Boolean,
' Integer and enum values. No setter validates, converts or touches any other property, so code
' that changes the screen's state must assign each related property itself. Getters only return
' the stored field and do no other work.
Imports System.Windows.Input
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base
Imports System.Collections.ObjectModel


Namespace ViewModels.CreditCards

    Partial Public Class CreditCardsViewModel
        Inherits BaseViewModel
#Region "Commands"

        ''' <summary>
        ''' The getter creates nothing on demand; it returns whatever instance was last stored in
        ''' the backing field, through this setter or directly.
        ''' </summary>
        Public Property TransactionSelectedCommand() As ICommand
            Get
                Return _TransactionSelectedCommand
            End Get
            Set(ByVal value As ICommand)

                ' Replacing the command with a different instance always raises a change, even if
                ' the new one would behave the same. This lets the bound control pick up the new
                ' instance. Assigning the same instance again does nothing.
                If Object.Equals(_TransactionSelectedCommand, value) Then
                    Return
                End If

                ' The field is stored before OnPropertyChanged runs, so anything reacting to that
                ' call and reading TransactionSelectedCommand back gets the new instance rather
                ' than the old one.
                _TransactionSelectedCommand = value

                ' NameOf keeps the raised name in step with the property if it is renamed. A
                ' literal string would keep compiling after a rename but would silently stop
                ' updating the view.
                OnPropertyChanged(NameOf(TransactionSelectedCommand))

            End Set
        End Property

        ''' <summary>
        ''' Follows the same compare, store and call shape as the other command properties.
        ''' Assigning Nothing while a command is stored counts as a change, because Object.Equals
        ''' returns False for one Nothing and one non-Nothing argument.
        ''' </summary>
        Public Property IDEntryNumberPadCommand() As ICommand
            Get
                Return _IDEntryNumberPadCommand
            End Get
            Set(ByVal value As ICommand)

                If Object.Equals(_IDEntryNumberPadCommand, value) Then
                    Return
                End If

                _IDEntryNumberPadCommand = value

                ' Reached only past the early return, so putting back the command that is already
                ' stored makes no OnPropertyChanged call at all.
                OnPropertyChanged(NameOf(IDEntryNumberPadCommand))

            End Set
        End Property

        ''' <summary>
        ''' Each number pad command has its own field, separate from IDEntryNumberPadCommand. The
        ''' same instance may be assigned to both, and each setter then runs its own comparison and
        ''' makes its own call.
        ''' </summary>
        Public Property ChargeAmountNumberPadButtonCommand() As ICommand
            Get
                Return _ChargeAmountNumberPadButtonCommand
            End Get
            Set(ByVal value As ICommand)

                If Object.Equals(_ChargeAmountNumberPadButtonCommand, value) Then
                    Return
                End If

                _ChargeAmountNumberPadButtonCommand = value

                OnPropertyChanged(NameOf(ChargeAmountNumberPadButtonCommand))

            End Set
        End Property

        ''' <summary>
        ''' Example: assigning command A, then A again, then B makes two OnPropertyChanged calls,
        ''' one for A and one for B. The repeated A leaves at the early return.
        ''' </summary>
        Public Property MainButtonCommand() As ICommand
            Get
                Return _MainButtonCommand
            End Get
            Set(ByVal value As ICommand)

                If Object.Equals(_MainButtonCommand, value) Then
                    Return
                End If

                _MainButtonCommand = value

                OnPropertyChanged(NameOf(MainButtonCommand))

            End Set
        End Property

#End Region

        ''' <summary>
        ''' Plain flag. The setter starts no action of its own, so any code whose behaviour depends
        ''' on it has to read AutomaticCardSwipe when it runs.
        ''' </summary>
        Public Property AutomaticCardSwipe() As Boolean
            Get
                Return _AutomaticCardSwipe
            End Get
            Set(ByVal value As Boolean)
                ' Boolean = comparison: assigning True while True is already stored returns before
                ' the store, and no call is made.
                If _AutomaticCardSwipe = value Then
                    Return
                End If

                _AutomaticCardSwipe = value

                OnPropertyChanged(NameOf(AutomaticCardSwipe))
            End Set
        End Property

        ''' <summary>
        ''' One of three separate summary slots, along with BatchSummary and DatacapBatchSummary.
        ''' Each has its own field and setter, and assigning one leaves the other two as they were.
        ''' </summary>
        Public Property CredomaticBatchSummary() As CredomaticBatchSummary
            Get
                Return _CredomaticBatchSummary
            End Get
            Set(ByVal value As CredomaticBatchSummary)

                ' Object.Equals returns True for the same instance or for two Nothing values.
                ' Otherwise it calls the type's Equals override when one exists. If
                ' CredomaticBatchSummary defines value equality, a new but equal summary is
                ' dropped here and the old instance stays stored and bound.
                If Object.Equals(_CredomaticBatchSummary, value) Then
                    Return
                End If

                _CredomaticBatchSummary = value

                OnPropertyChanged(NameOf(CredomaticBatchSummary))

            End Set
        End Property

        ''' <summary>
        ''' Kept apart from ActiveCreditCardTransaction. The two have different types and fields,
        ''' and setting one does not update the other.
        ''' </summary>
        Public Property CredomaticTransaction() As CredomaticTransaction
            Get
                Return _CredomaticTransaction
            End Get
            Set(ByVal value As CredomaticTransaction)

                If Object.Equals(_CredomaticTransaction, value) Then
                    Return
                End If

                _CredomaticTransaction = value

                OnPropertyChanged(NameOf(CredomaticTransaction))

            End Set
        End Property

        ''' <summary>
        ''' Stored as given and returned unchanged by the getter. The setter does not check the
        ''' string's content or format.
        ''' </summary>
        Public Property ResponseBalanceDueIconData() As String
            Get
                Return _ResponseBalanceDueIconData
            End Get

            Set(ByVal value As String)
                ' The ordinal comparison is case-sensitive and culture-independent, so a value
                ' that differs only in letter case still counts as a change. Nothing and an empty
                ' string are not equal under this comparison, so switching between them raises a
                ' notification.
                If String.Equals(_ResponseBalanceDueIconData, value, StringComparison.Ordinal) Then
                    Return
                End If

                _ResponseBalanceDueIconData = value
                OnPropertyChanged(NameOf(ResponseBalanceDueIconData))
            End Set
        End Property

        ''' <summary>
        ''' A separate field from the icon data. A caller changing both sets each one, and each
        ''' assignment that differs makes its own OnPropertyChanged call.
        ''' </summary>
        Public Property ResponseBalanceDueBackground() As String
            Get
                Return _ResponseBalanceDueBackground
            End Get

            Set(ByVal value As String)
                If String.Equals(_ResponseBalanceDueBackground, value, StringComparison.Ordinal) Then
                    Return
                End If

                _ResponseBalanceDueBackground = value
                OnPropertyChanged(NameOf(ResponseBalanceDueBackground))
            End Set
        End Property

        ''' <summary>
        ''' Has the same enum type as SignatureSlipType but its own field. Assigning one never
        ''' changes the other, so the two can hold different members.
        ''' </summary>
        Public Property SignatureSlipButtonSelection() As eSignatureSlipType
            Get
                Return _SignatureSlipButtonSelection
            End Get
            Set(ByVal value As eSignatureSlipType)
                ' Enum equality compares the underlying numbers. If two members share a number,
                ' assigning the second after the first is skipped.
                If _SignatureSlipButtonSelection = value Then
                    Return
                End If

                _SignatureSlipButtonSelection = value
                OnPropertyChanged(NameOf(SignatureSlipButtonSelection))
            End Set
        End Property

        Public Property SignatureSlipTypeButtonsVisible() As Boolean
            Get
                Return _SignatureSlipTypeButtonsVisible
            End Get
            Set(value As Boolean)
                ' This single-line If ... Then Return form behaves the same as the block form used
                ' by most other setters here.
                If _SignatureSlipTypeButtonsVisible = value Then Return
                _SignatureSlipTypeButtonsVisible = value
                OnPropertyChanged(NameOf(SignatureSlipTypeButtonsVisible))
            End Set
        End Property

        Public Property SignatureSlipType() As eSignatureSlipType
            Get
                Return _SignatureSlipType
            End Get
            Set(value As eSignatureSlipType)
                ' The setter does no range check, so an enum value that matches no declared member
                ' is compared and stored like any other.
                If _SignatureSlipType = value Then Return
                _SignatureSlipType = value
                OnPropertyChanged(NameOf(SignatureSlipType))
            End Set
        End Property

        ''' <summary>
        ''' Set independently of BatchSummary. The flag can be True while BatchSummary holds
        ''' Nothing, or the reverse.
        ''' </summary>
        Public Property BatchSummaryVisible() As Boolean
            Get
                Return _BatchSummaryVisible
            End Get
            Set(value As Boolean)
                If _BatchSummaryVisible = value Then Return
                _BatchSummaryVisible = value
                OnPropertyChanged(NameOf(BatchSummaryVisible))
            End Set
        End Property

        ''' <summary>
        ''' Example: if BatchSummary holds summary S and its members are edited in place, assigning
        ''' S again ends at the early return and OnPropertyChanged is not called for it.
        ''' </summary>
        Public Property BatchSummary() As BatchSummary
            Get
                Return _BatchSummary
            End Get
            Set(ByVal value As BatchSummary)

                If Object.Equals(_BatchSummary, value) Then
                    Return
                End If

                _BatchSummary = value

                OnPropertyChanged(NameOf(BatchSummary))

            End Set
        End Property

        ''' <summary>
        ''' Uses the same Object.Equals test, so two Nothing values count as equal. Clearing a slot
        ''' that already holds Nothing makes no call.
        ''' </summary>
        Public Property DatacapBatchSummary() As DatacapBatchSummary
            Get
                Return _DatacapBatchSummary
            End Get
            Set(ByVal value As DatacapBatchSummary)

                If Object.Equals(_DatacapBatchSummary, value) Then
                    Return
                End If

                _DatacapBatchSummary = value

                OnPropertyChanged(NameOf(DatacapBatchSummary))

            End Set
        End Property

        ''' <summary>
        ''' Separate from the balance due text, icon data and background. Hiding it leaves those
        ''' values stored, and they stay as they were when it is set True again.
        ''' </summary>
        Public Property ResponseBalanceDueVisible() As Boolean
            Get
                Return _ResponseBalanceDueVisible
            End Get
            Set(ByVal value As Boolean)
                If _ResponseBalanceDueVisible = value Then
                    Return
                End If

                _ResponseBalanceDueVisible = value
                OnPropertyChanged(NameOf(ResponseBalanceDueVisible))
            End Set
        End Property

        ''' <summary>
        ''' Example: replacing "10.00" with "10.00" returns early, but replacing it with "10.0" is a
        ''' change under ordinal comparison, even though both could read as the same amount.
        ''' </summary>
        Public Property ResponseBalanceDueText() As String
            Get
                Return _ResponseBalanceDueText
            End Get

            Set(ByVal value As String)
                If String.Equals(_ResponseBalanceDueText, value, StringComparison.Ordinal) Then
                    Return
                End If

                _ResponseBalanceDueText = value
                OnPropertyChanged(NameOf(ResponseBalanceDueText))
            End Set
        End Property

        ''' <summary>
        ''' This flag and ReversalFromResponseButtonVisible have separate fields. Setting one to
        ''' True does not set the other to False, so both can be True at once unless the caller
        ''' assigns both.
        ''' </summary>
        Public Property ReversalButtonVisible() As Boolean
            Get
                Return _ReversalButtonVisible
            End Get
            Set(ByVal value As Boolean)
                If _ReversalButtonVisible = value Then
                    Return
                End If

                _ReversalButtonVisible = value
                OnPropertyChanged(NameOf(ReversalButtonVisible))
            End Set
        End Property

        Public Property ReversalFromResponseButtonVisible() As Boolean
            Get
                Return _ReversalFromResponseButtonVisible
            End Get
            Set(ByVal value As Boolean)
                If _ReversalFromResponseButtonVisible = value Then
                    Return
                End If

                _ReversalFromResponseButtonVisible = value
                OnPropertyChanged(NameOf(ReversalFromResponseButtonVisible))
            End Set
        End Property

        ''' <summary>
        ''' The four presets are independent Integer fields with no range check. Zero and negative
        ''' values are stored and passed on like any other value.
        ''' </summary>
        Public Property BarTabPreset1() As Integer
            Get
                Return _BarTabPreset1
            End Get
            Set(ByVal value As Integer)
                ' Example: with 20 stored, assigning 20 returns here. Assigning 25 stores 25 and
                ' calls OnPropertyChanged with "BarTabPreset1".
                If _BarTabPreset1 = value Then
                    Return
                End If

                _BarTabPreset1 = value
                OnPropertyChanged(NameOf(BarTabPreset1))
            End Set
        End Property

        Public Property BarTabPreset2() As Integer
            Get
                Return _BarTabPreset2
            End Get
            Set(ByVal value As Integer)
                If _BarTabPreset2 = value Then
                    Return
                End If

                _BarTabPreset2 = value
                OnPropertyChanged(NameOf(BarTabPreset2))
            End Set
        End Property

        Public Property BarTabPreset3() As Integer
            Get
                Return _BarTabPreset3
            End Get
            Set(ByVal value As Integer)
                If _BarTabPreset3 = value Then
                    Return
                End If

                _BarTabPreset3 = value
                OnPropertyChanged(NameOf(BarTabPreset3))
            End Set
        End Property

        ''' <summary>
        ''' Setting all four presets makes one call per preset whose value actually changed, so
        ''' anywhere from zero to four calls.
        ''' </summary>
        Public Property BarTabPreset4() As Integer
            Get
                Return _BarTabPreset4
            End Get
            Set(ByVal value As Integer)
                If _BarTabPreset4 = value Then
                    Return
                End If

                _BarTabPreset4 = value
                OnPropertyChanged(NameOf(BarTabPreset4))
            End Set
        End Property

        ''' <summary>
        ''' Separate from the preset values. Hiding the presets does not clear BarTabPreset1 through
        ''' BarTabPreset4.
        ''' </summary>
        Public Property BarTabPresetsVisible() As Boolean
            Get
                Return _BarTabPresetsVisible
            End Get
            Set(ByVal value As Boolean)
                If _BarTabPresetsVisible = value Then
                    Return
                End If

                _BarTabPresetsVisible = value
                OnPropertyChanged(NameOf(BarTabPresetsVisible))
            End Set
        End Property

        ''' <summary>
        ''' Like the other visibility flags, it keeps only its own field. Switching between button
        ''' sets means assigning each related flag, and each change makes its own call.
        ''' </summary>
        Public Property BatchButtonVisible() As Boolean
            Get
                Return _BatchButtonVisible
            End Get
            Set(ByVal value As Boolean)
                If _BatchButtonVisible = value Then
                    Return
                End If

                _BatchButtonVisible = value
                OnPropertyChanged(NameOf(BatchButtonVisible))
            End Set
        End Property

        ''' <summary>
        ''' Distinct from ResultsAddTipButtonVisible. Each has its own field, so showing one does
        ''' not affect the other.
        ''' </summary>
        Public Property AddTipButtonVisible() As Boolean
            Get
                Return _AddTipButtonVisible
            End Get
            Set(ByVal value As Boolean)
                If _AddTipButtonVisible = value Then
                    Return
                End If

                _AddTipButtonVisible = value
                OnPropertyChanged(NameOf(AddTipButtonVisible))
            End Set
        End Property

        ''' <summary>
        ''' Independent Boolean with the same early return: assigning False while False is stored
        ''' makes no call.
        ''' </summary>
        Public Property RefundMethodVisible() As Boolean
            Get
                Return _RefundMethodVisible
            End Get
            Set(ByVal value As Boolean)
                If _RefundMethodVisible = value Then
                    Return
                End If

                _RefundMethodVisible = value
                OnPropertyChanged(NameOf(RefundMethodVisible))
            End Set
        End Property

        Public Property ResultsAddTipButtonVisible() As Boolean
            Get
                Return _ResultsAddTipButtonVisible
            End Get
            Set(ByVal value As Boolean)
                If _ResultsAddTipButtonVisible = value Then
                    Return
                End If

                _ResultsAddTipButtonVisible = value
                OnPropertyChanged(NameOf(ResultsAddTipButtonVisible))
            End Set
        End Property

        ''' <summary>
        ''' Stored alone. Nothing in this setter ties it to AddTipButtonVisible or
        ''' ResultsAddTipButtonVisible.
        ''' </summary>
        Public Property ZeroGratuitiesButtonVisible() As Boolean
            Get
                Return _ZeroGratuitiesButtonVisible
            End Get
            Set(ByVal value As Boolean)
                If _ZeroGratuitiesButtonVisible = value Then
                    Return
                End If

                _ZeroGratuitiesButtonVisible = value
                OnPropertyChanged(NameOf(ZeroGratuitiesButtonVisible))
            End Set
        End Property

        ''' <summary>
        ''' No trimming or formatting is applied. " Add" with a leading space differs from "Add"
        ''' under ordinal comparison and is stored with the space.
        ''' </summary>
        Public Property AddGratuityButtonText() As String
            Get
                Return _AddGratuityButtonText
            End Get

            Set(ByVal value As String)
                If String.Equals(_AddGratuityButtonText, value, StringComparison.Ordinal) Then
                    Return
                End If

                _AddGratuityButtonText = value
                OnPropertyChanged(NameOf(AddGratuityButtonText))
            End Set
        End Property

        ''' <summary>
        ''' Has its own field, separate from ResponseButtonsVisible, so the footer and the response
        ''' buttons can be shown or hidden apart.
        ''' </summary>
        Public Property ResponseFooterVisible() As Boolean
            Get
                Return _ResponseFooterVisible
            End Get
            Set(ByVal value As Boolean)
                If _ResponseFooterVisible = value Then
                    Return
                End If

                _ResponseFooterVisible = value
                OnPropertyChanged(NameOf(ResponseFooterVisible))
            End Set
        End Property

        ''' <summary>
        ''' Background and foreground are separate strings. Changing both makes two calls, and when
        ''' the first call runs the second property still holds its old value.
        ''' </summary>
        Public Property PleaseWaitBackgroundColor() As String
            Get
                Return _PleaseWaitBackgroundColor
            End Get

            Set(ByVal value As String)
                If String.Equals(_PleaseWaitBackgroundColor, value, StringComparison.Ordinal) Then
                    Return
                End If

                _PleaseWaitBackgroundColor = value

                OnPropertyChanged(NameOf(PleaseWaitBackgroundColor))
            End Set
        End Property

        Public Property PleaseWaitForegroundColor() As String
            Get
                Return _PleaseWaitForegroundColor
            End Get

            Set(ByVal value As String)
                If String.Equals(_PleaseWaitForegroundColor, value, StringComparison.Ordinal) Then
                    Return
                End If

                _PleaseWaitForegroundColor = value

                OnPropertyChanged(NameOf(PleaseWaitForegroundColor))
            End Set
        End Property

        ''' <summary>
        ''' Kept apart from PleaseWaitVisible. Hiding the wait display does not reset this flag, so
        ''' it keeps its last value for the next time the wait display is shown.
        ''' </summary>
        Public Property PleaseWaitArrowsVisible() As Boolean
            Get
                Return _PleaseWaitArrowsVisible
            End Get
            Set(ByVal value As Boolean)
                If _PleaseWaitArrowsVisible = value Then
                    Return
                End If

                _PleaseWaitArrowsVisible = value
                OnPropertyChanged(NameOf(PleaseWaitArrowsVisible))
            End Set
        End Property

        ''' <summary>
        ''' Another independent flag of the wait display. A caller that sets it alongside the arrows
        ''' flag makes separate calls for each change.
        ''' </summary>
        Public Property PleaseWaitCreditCardTerminalVisible() As Boolean
            Get
                Return _PleaseWaitCreditCardTerminalVisible
            End Get
            Set(ByVal value As Boolean)
                If _PleaseWaitCreditCardTerminalVisible = value Then
                    Return
                End If

                _PleaseWaitCreditCardTerminalVisible = value
                OnPropertyChanged(NameOf(PleaseWaitCreditCardTerminalVisible))
            End Set
        End Property

        ''' <summary>
        ''' Example: typing that moves the text from "12" to "123" makes one call, and assigning
        ''' "123" again makes none. Each whole string replaces the previous one.
        ''' </summary>
        Public Property VoiceAuthNumberPadText() As String
            Get
                Return _VoiceAuthNumberPadText
            End Get

            Set(ByVal value As String)
                If String.Equals(_VoiceAuthNumberPadText, value, StringComparison.Ordinal) Then
                    Return
                End If

                _VoiceAuthNumberPadText = value
                OnPropertyChanged(NameOf(VoiceAuthNumberPadText))
            End Set
        End Property

        ''' <summary>
        ''' Not linked to VoiceAuthNumberPadText. Changing the text leaves this flag as it was, so
        ''' clearing the error takes its own assignment.
        ''' </summary>
        Public Property VoiceAuthErrorVisible() As Boolean
            Get
                Return _VoiceAuthErrorVisible
            End Get
            Set(ByVal value As Boolean)
                If _VoiceAuthErrorVisible = value Then
                    Return
                End If

                _VoiceAuthErrorVisible = value
                OnPropertyChanged(NameOf(VoiceAuthErrorVisible))
            End Set
        End Property

        Public Property VoiceAuthNumberPadVisible() As Boolean
            Get
                Return _VoiceAuthNumberPadVisible
            End Get
            Set(ByVal value As Boolean)
                If _VoiceAuthNumberPadVisible = value Then
                    Return
                End If

                _VoiceAuthNumberPadVisible = value
                OnPropertyChanged(NameOf(VoiceAuthNumberPadVisible))
            End Set
        End Property

        ''' <summary>
        ''' Stored as given. If 0 is already stored, assigning 0 again makes no call, the same as
        ''' for any other value.
        ''' </summary>
        Public Property NewDatacapBarTabId() As Integer
            Get
                Return _NewDatacapBarTabId
            End Get
            Set(ByVal value As Integer)
                If _NewDatacapBarTabId = value Then
                    Return
                End If

                _NewDatacapBarTabId = value
                OnPropertyChanged(NameOf(NewDatacapBarTabId))
            End Set
        End Property

        ''' <summary>
        ''' Independent flag. This setter neither shows nor hides any other element.
        ''' </summary>
        Public Property VoidSaleMessageVisible() As Boolean
            Get
                Return _VoidSaleMessageVisible
            End Get
            Set(ByVal value As Boolean)
                If _VoidSaleMessageVisible = value Then
                    Return
                End If

                _VoidSaleMessageVisible = value
                OnPropertyChanged(NameOf(VoidSaleMessageVisible))
            End Set
        End Property

        Public Property TransactionsListVisible() As Boolean
            Get
                Return _TransactionsListVisible
            End Get
            Set(ByVal value As Boolean)
                If _TransactionsListVisible = value Then
                    Return
                End If

                _TransactionsListVisible = value
                OnPropertyChanged(NameOf(TransactionsListVisible))
            End Set
        End Property

        ''' <summary>
        ''' Any Integer is accepted, including negatives and values past the number of filters. The
        ''' only check is equality with the stored index.
        ''' </summary>
        Public Property TransactionsListFilterIndex() As Integer
            Get
                Return _TransactionsListFilterIndex
            End Get
            Set(ByVal value As Integer)
                If _TransactionsListFilterIndex = value Then
                    Return
                End If

                _TransactionsListFilterIndex = value
                OnPropertyChanged(NameOf(TransactionsListFilterIndex))
            End Set
        End Property

        ''' <summary>
        ''' Separate from TransactionsListVisible. The filter button can be shown while the list is
        ''' hidden, unless the caller sets both.
        ''' </summary>
        Public Property TransactionsListFilterButtonVisible() As Boolean
            Get
                Return _TransactionsListFilterButtonVisible
            End Get
            Set(ByVal value As Boolean)
                If _TransactionsListFilterButtonVisible = value Then
                    Return
                End If

                _TransactionsListFilterButtonVisible = value
                OnPropertyChanged(NameOf(TransactionsListFilterButtonVisible))
            End Set
        End Property

        ''' <summary>
        ''' Header text stored as given. Case differences alone count as a change under the ordinal
        ''' comparison.
        ''' </summary>
        Public Property ChargeAmountHeaderText() As String
            Get
                Return _ChargeAmountHeaderText
            End Get

            Set(ByVal value As String)
                If String.Equals(_ChargeAmountHeaderText, value, StringComparison.Ordinal) Then
                    Return
                End If

                _ChargeAmountHeaderText = value
                OnPropertyChanged(NameOf(ChargeAmountHeaderText))
            End Set
        End Property

        ''' <summary>
        ''' Replaces the whole text on each change. The setter never builds or formats it.
        ''' </summary>
        Public Property ConfirmationProcessButtonText() As String
            Get
                Return _ConfirmationProcessButtonText
            End Get

            Set(ByVal value As String)
                If String.Equals(_ConfirmationProcessButtonText, value, StringComparison.Ordinal) Then
                    Return
                End If

                _ConfirmationProcessButtonText = value
                OnPropertyChanged(NameOf(ConfirmationProcessButtonText))
            End Set
        End Property

        ''' <summary>
        ''' Independent of the other ID entry texts. Each one has its own field and call, and none
        ''' updates the others.
        ''' </summary>
        Public Property IDEntryMiddleText() As String
            Get
                Return _IDEntryMiddleText
            End Get

            Set(ByVal value As String)
                If String.Equals(_IDEntryMiddleText, value, StringComparison.Ordinal) Then
                    Return
                End If

                _IDEntryMiddleText = value
                OnPropertyChanged(NameOf(IDEntryMiddleText))
            End Set
        End Property

        Public Property CurrentTransactionsListFiltered() As ObservableCollection(Of CreditCardTransaction)
            Get
                Return _CurrentTransactionsListFiltered
            End Get
            Set(ByVal value As ObservableCollection(Of CreditCardTransaction))

                ' ObservableCollection does not override Equals, so this is a reference
                ' comparison. Assigning the same instance back after editing it does nothing. A
                ' different instance holding identical items still notifies.
                If Object.Equals(_CurrentTransactionsListFiltered, value) Then
                    Return
                End If

                _CurrentTransactionsListFiltered = value

                OnPropertyChanged(NameOf(CurrentTransactionsListFiltered))

            End Set
        End Property

        ''' <summary>
        ''' Separate from TransactionLogText. Hiding the log keeps its text stored.
        ''' </summary>
        Public Property TransactionLogVisible() As Boolean
            Get
                Return _TransactionLogVisible
            End Get
            Set(ByVal value As Boolean)
                If _TransactionLogVisible = value Then
                    Return
                End If

                _TransactionLogVisible = value
                OnPropertyChanged(NameOf(TransactionLogVisible))
            End Set
        End Property

        Public Property TransactionLogText() As String
            Get
                Return _TransactionLogText
            End Get

            Set(ByVal value As String)
                ' The log text is compared in full on every assignment. Appending to a long log
                ' costs a comparison over the whole old text before the new value is stored.
                If String.Equals(_TransactionLogText, value, StringComparison.Ordinal) Then
                    Return
                End If

                ' The setter replaces the whole log rather than appending, so a caller adding a
                ' line must build the combined string before assigning it.
                _TransactionLogText = value
                OnPropertyChanged(NameOf(TransactionLogText))
            End Set
        End Property

        ''' <summary>
        ''' This regular button id and SelectedManagerButtonId are stored apart. Selecting in one
        ''' group does not reset the other.
        ''' </summary>
        Public Property SelectedRegularButtonId() As Integer
            Get
                Return _SelectedRegularButtonId
            End Get
            Set(ByVal value As Integer)
                If _SelectedRegularButtonId = value Then
                    Return
                End If

                _SelectedRegularButtonId = value
                OnPropertyChanged(NameOf(SelectedRegularButtonId))
            End Set
        End Property

        ''' <summary>
        ''' Any Integer is stored. No check ties the id to the buttons that are actually shown.
        ''' </summary>
        Public Property SelectedManagerButtonId() As Integer
            Get
                Return _SelectedManagerButtonId
            End Get
            Set(ByVal value As Integer)
                If _SelectedManagerButtonId = value Then
                    Return
                End If

                _SelectedManagerButtonId = value
                OnPropertyChanged(NameOf(SelectedManagerButtonId))
            End Set
        End Property

        ''' <summary>
        ''' This flag and SaleButtonsVisible are separate. Showing one group does not hide the
        ''' other.
        ''' </summary>
        Public Property ManagerButtonsVisible() As Boolean
            Get
                Return _ManagerButtonsVisible
            End Get
            Set(ByVal value As Boolean)
                If _ManagerButtonsVisible = value Then
                    Return
                End If

                _ManagerButtonsVisible = value
                OnPropertyChanged(NameOf(ManagerButtonsVisible))
            End Set
        End Property

        Public Property SaleButtonsVisible() As Boolean
            Get
                Return _SaleButtonsVisible
            End Get
            Set(ByVal value As Boolean)
                If _SaleButtonsVisible = value Then
                    Return
                End If

                _SaleButtonsVisible = value
                OnPropertyChanged(NameOf(SaleButtonsVisible))
            End Set
        End Property

        ''' <summary>
        ''' Separate from ResponseBalanceDueIconData, even though both hold icon data as strings.
        ''' Setting one does not affect the other.
        ''' </summary>
        Public Property ResponseIconData() As String
            Get
                Return _ResponseIconData
            End Get

            Set(ByVal value As String)
                If String.Equals(_ResponseIconData, value, StringComparison.Ordinal) Then
                    Return
                End If

                _ResponseIconData = value
                OnPropertyChanged(NameOf(ResponseIconData))
            End Set
        End Property

        ''' <summary>
        ''' The main wait flag. Its arrow, terminal and colour properties keep their own values
        ''' whether this is True or False.
        ''' </summary>
        Public Property PleaseWaitVisible() As Boolean
            Get
                Return _PleaseWaitVisible
            End Get
            Set(ByVal value As Boolean)
                If _PleaseWaitVisible = value Then
                    Return
                End If

                _PleaseWaitVisible = value
                OnPropertyChanged(NameOf(PleaseWaitVisible))
            End Set
        End Property

        ''' <summary>
        ''' An enabled state rather than a visibility flag. It is stored apart from every visibility
        ''' flag, so the button can be hidden while still enabled.
        ''' </summary>
        Public Property AddGratuityResponseButtonEnabled() As Boolean
            Get
                Return _AddGratuityResponseButtonEnabled
            End Get
            Set(ByVal value As Boolean)
                If _AddGratuityResponseButtonEnabled = value Then
                    Return
                End If

                _AddGratuityResponseButtonEnabled = value
                OnPropertyChanged(NameOf(AddGratuityResponseButtonEnabled))
            End Set
        End Property

        ''' <summary>
        ''' Response buttons visibility. It is set independently of ResponseFooterVisible and
        ''' AddGratuityResponseButtonEnabled.
        ''' </summary>
        Public Property ResponseButtonsVisible() As Boolean
            Get
                Return _ResponseButtonsVisible
            End Get
            Set(ByVal value As Boolean)
                If _ResponseButtonsVisible = value Then
                    Return
                End If

                _ResponseButtonsVisible = value
                OnPropertyChanged(NameOf(ResponseButtonsVisible))
            End Set
        End Property

        ''' <summary>
        ''' Has the same type as the items of CurrentTransactionsListFiltered, but the setter does
        ''' not check that the assigned transaction is in that collection. Replacing the collection
        ''' also does not clear this property.
        ''' </summary>
        Public Property ActiveCreditCardTransaction() As CreditCardTransaction
            Get
                Return _ActiveCreditCardTransaction
            End Get
            Set(ByVal value As CreditCardTransaction)

                ' Editing the active transaction's members and then assigning the same instance
                ' ends here, so that reassignment makes no call.
                If Object.Equals(_ActiveCreditCardTransaction, value) Then
                    Return
                End If

                _ActiveCreditCardTransaction = value

                OnPropertyChanged(NameOf(ActiveCreditCardTransaction))

            End Set
        End Property

        ''' <summary>
        ''' Top header of the confirmation view. It is independent of IDEntryTopHeaderText and keeps
        ''' its own field.
        ''' </summary>
        Public Property IDEntryConfirmationTopHeaderText() As String
            Get
                Return _IDEntryConfirmationTopHeaderText
            End Get

            Set(ByVal value As String)
                If String.Equals(_IDEntryConfirmationTopHeaderText, value, StringComparison.Ordinal) Then
                    Return
                End If

                _IDEntryConfirmationTopHeaderText = value
                OnPropertyChanged(NameOf(IDEntryConfirmationTopHeaderText))
            End Set
        End Property

        Public Property IDEntryConfirmationCenterText() As String
            Get
                Return _IDEntryConfirmationCenterText
            End Get

            Set(ByVal value As String)
                If String.Equals(_IDEntryConfirmationCenterText, value, StringComparison.Ordinal) Then
                    Return
                End If

                _IDEntryConfirmationCenterText = value
                OnPropertyChanged(NameOf(IDEntryConfirmationCenterText))
            End Set
        End Property

        ''' <summary>
        ''' Showing the confirmation does not change IDEntryConfirmationTopHeaderText or
        ''' IDEntryConfirmationCenterText, so those keep whatever was last assigned.
        ''' </summary>
        Public Property IDEntryConfirmationVisible() As Boolean
            Get
                Return _IDEntryConfirmationVisible
            End Get
            Set(ByVal value As Boolean)
                If _IDEntryConfirmationVisible = value Then
                    Return
                End If

                _IDEntryConfirmationVisible = value
                OnPropertyChanged(NameOf(IDEntryConfirmationVisible))
            End Set
        End Property

        ''' <summary>
        ''' Not tied to IDEntryNumberPadText. Changing the text leaves the error flag as it was, so
        ''' clearing the error takes a separate assignment.
        ''' </summary>
        Public Property IDEntryNumberPadErrorVisible() As Boolean
            Get
                Return _IDEntryNumberPadErrorVisible
            End Get
            Set(ByVal value As Boolean)
                If _IDEntryNumberPadErrorVisible = value Then
                    Return
                End If

                _IDEntryNumberPadErrorVisible = value
                OnPropertyChanged(NameOf(IDEntryNumberPadErrorVisible))
            End Set
        End Property

        Public Property IDEntryHeaderText() As String
            Get
                Return _IDEntryHeaderText
            End Get

            Set(ByVal value As String)
                If String.Equals(_IDEntryHeaderText, value, StringComparison.Ordinal) Then
                    Return
                End If

                _IDEntryHeaderText = value
                OnPropertyChanged(NameOf(IDEntryHeaderText))
            End Set
        End Property

        Public Property IDEntryTopHeaderText() As String
            Get
                Return _IDEntryTopHeaderText
            End Get

            Set(ByVal value As String)
                If String.Equals(_IDEntryTopHeaderText, value, StringComparison.Ordinal) Then
                    Return
                End If

                _IDEntryTopHeaderText = value
                OnPropertyChanged(NameOf(IDEntryTopHeaderText))
            End Set
        End Property

        ''' <summary>
        ''' Example: moving from "" to "4" and then to "45" makes two calls. Assigning "45" again
        ''' makes none.
        ''' </summary>
        Public Property IDEntryNumberPadText() As String
            Get
                Return _IDEntryNumberPadText
            End Get

            Set(ByVal value As String)
                If String.Equals(_IDEntryNumberPadText, value, StringComparison.Ordinal) Then
                    Return
                End If

                _IDEntryNumberPadText = value
                ' Called after the field holds the new text, so a handler that reads
                ' IDEntryNumberPadText during the call sees the updated digits.
                OnPropertyChanged(NameOf(IDEntryNumberPadText))

            End Set
        End Property

    End Class

End Namespace
