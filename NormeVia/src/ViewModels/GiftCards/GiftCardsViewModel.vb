' Holds the state a gift card screen binds to, and turns a cloud gift card transaction into the
' local transaction model the screen lists. Nearly every public member is a property whose setter
' compares the new value with its backing field and returns early when they match, so
' OnPropertyChanged fires only on a real change. Strings compare ordinally, booleans and integers
' with =, and objects, enums and commands through the shared Object.Equals. The conversion reads
' the transaction type to decide whether the amount is a sale or an added value. It then derives
' the display text and row colour from that choice.
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base
Imports CloudClient
Imports CommunityToolkit.Mvvm.Input
Imports PosExtensionsStandard
Imports HttpClientAPI
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports Xamarin.Forms

Namespace ViewModels.GiftCards
    Partial Public Class GiftCardsViewModel
        Inherits BaseViewModel

#Region " Response Icon Fields"

        ' SVG path data for a Green CheckMark
        ' Can be used within a Path object as the value for the SVG.Data property
        Private Const ResponseIconCheckMark As String =
                "M377.604,214.733c-46.756,0-84.659,37.903-84.659,84.658c0,46.756,37.903,84.66,84.659,84.66 s84.659-37.904,84.659-84.66C462.263,252.636,424.359,214.733,377.604,214.733z M363.2,344.992l-39.997-40.008l17.03-17.035 l22.967,22.973l53.021-53.021l17.038,17.027L363.2,344.992z M424.655,182.116H49.737V157.95c0-16.568,13.432-30,30-30h314.918 c16.568,0,30,13.432,30,30V182.116z M296.527,380.467c-21.656-21.656-33.583-50.449-33.583-81.076 c0-24.225,7.47-47.301,21.308-66.608H49.737v120.167c0,16.568,13.432,30,30,30h219.358 C298.23,382.135,297.371,381.311,296.527,380.467z M167.405,331.949H95.737v-19h71.668V331.949z M227.905,292.449H95.737v-19 h132.168V292.449z "

        ' SVG path data for a Red X in a circle
        ' Can be used within a Path object as the value for the SVG.Data property
        Private Const ResponseIconError As String =
                "M424.654,182.116H49.736V157.95c0-16.568,13.432-30,30-30h314.918c16.568,0,30,13.432,30,30 V182.116z M296.527,380.468c-21.656-21.656-33.584-50.451-33.584-81.076c0-24.227,7.471-47.303,21.309-66.609H49.736V352.95 c0,16.568,13.432,30,30,30h219.359C298.23,382.136,297.371,381.312,296.527,380.468z M167.404,331.95H95.736v-19h71.668V331.95z M227.904,292.45H95.736v-19h132.168V292.45z M377.604,214.733c-46.754,0-84.66,37.902-84.66,84.66 c0,46.754,37.906,84.656,84.66,84.656c46.756,0,84.66-37.902,84.66-84.656C462.264,252.636,424.359,214.733,377.604,214.733z M409.711,349.755l-31.695-31.693l-31.695,31.695l-17.023-17.033l31.689-31.693l-31.693-31.689l17.033-17.023l31.688,31.682 l31.682-31.686l17.037,17.025l-31.688,31.691l31.693,31.686L409.711,349.755z"

#End Region ' Response Icon Fields

#Region " Fields"

        ''' <summary>
        ''' Backing store for the private GiftEPayTranCode property; it holds the enum's zero value
        ''' until first assigned.
        ''' </summary>
        Private _GiftEPayTranCode As eGIFTePayTranCode

        ''' <summary>
        ''' Starts at 0 until the bound SelectedTransactionId setter writes a value.
        ''' </summary>
        Private _SelectedTransactionId As Integer

        ''' <summary>
        ''' Starts as Nothing; only the SelectedTransaction setter assigns it and raises a
        ''' notification.
        ''' </summary>
        Private _SelectedTransaction As GiftCardServerLog

        Private _activeCard As Card
        ''' <summary>
        ''' Qualified because CloudClient and LormeTia are both imported and each has a
        ''' GiftCardTransaction; without the prefix the name is ambiguous.
        ''' </summary>
        Private _activeCloudTransaction As CloudClient.GiftCardTransaction

        ''' <summary>
        ''' Stores the resulting value of the Gift Cards does not expire in Filed Settings
        ''' </summary>
        Private _giftCardsNeverExpire As Boolean

        ''' <summary>
        ''' Stores the resulting value of the number of days after a card is initially loaded that the card remains active
        ''' We get this from the Filed Settings table: GiftCardDaysToExpire
        ''' </summary>
        Private _giftCardValidDays As Integer

        Private _numberPadMode As NumberPadMode

#End Region ' Fields

        ''' <summary>
        ''' Builds a fresh local transaction from a cloud one by copying ids, timestamps and void
        ''' data and choosing sale or add-value fields from the type code. The current user's id is
        ''' stamped on the result, not taken from the cloud record. On any failure it never returns
        ''' Nothing.
        ''' </summary>
        Private Function ConvertCloudTransactionToLocalTransaction(cloudTransaction As CloudClient.GiftCardTransaction) _
            As LormeTia.GiftCardTransaction

            ' Everything is inside the Try, so a Nothing cloudTransaction or a failing CurrentUser
            ' lookup ends in the Catch instead of reaching the caller.
            Try

                ' Members are set in the listed order, so .TimeDateStamp in TimeDateStampText
                ' reads the value assigned one line above; moving it higher would format the
                ' default instead. The confirmation starts hidden on every converted row.
                Dim localTransaction As New LormeTia.GiftCardTransaction() With
                    {
                        .TransactionId = cloudTransaction.TransactionId,
                        .GiftCardStripe = $"{cloudTransaction.CardId}", ' This is the way it is defined in the original sqlite version of Welsanex9 Android
                        .UserId = CurrentUser.UserId,
                        .TimeDateStamp = cloudTransaction.DateTimeStamp,
                        .TimeDateStampText = $"{.TimeDateStamp}",
                        .VoidTransactionConfirmationVisible = False
                    }

                ' Only the exact text "0" counts as a sale; any other code, including an empty or
                ' Nothing type, which VB's = treats as an empty string, falls to the add-value
                ' branch.
                If cloudTransaction.TransactionType = "0" Then ' transaction kind of represents our sale action
                    ' Example: type "0" with Amount 25 gives SaleAmount 25, AddValueAmount 0 and
                    ' text of TT_SALE followed by FormatCurrency(25), which uses the current
                    ' culture's currency format, such as $25.00 in a US culture.
                    localTransaction.SaleAmount = cloudTransaction.Amount
                    localTransaction.AddValueAmount = 0
                    localTransaction.TransactionTypeText = $"{TT_SALE} {FormatCurrency(localTransaction.SaleAmount)}"
                    ' Colours are kept as colour-name strings for binding, so a sale row and an
                    ' add-value row differ only by this text.
                    localTransaction.BackgroundColor = "Red"
                Else
                    ' Example: type "1" with Amount 10 gives SaleAmount 0, AddValueAmount 10 and
                    ' text of TT_ADDVALUE followed by the formatted 10. The unused amount field is
                    ' zeroed explicitly.
                    localTransaction.SaleAmount = 0
                    localTransaction.AddValueAmount = cloudTransaction.Amount
                    localTransaction.TransactionTypeText =
                        $"{TT_ADDVALUE} {FormatCurrency(localTransaction.AddValueAmount)}"
                    localTransaction.BackgroundColor = "DarkGreen"
                End If

                ' Void state and reason are copied the same way for both branches, so a voided
                ' sale and a voided add-value convert alike.
                localTransaction.Void = cloudTransaction.Void
                localTransaction.VoidReason = cloudTransaction.VoidReason
                localTransaction.OrderId = cloudTransaction.OrderId
                ' Example: OrderId 1234 produces TT_ORDER followed by " #1234".
                localTransaction.OrderIdText = $"{TT_ORDER} #{localTransaction.OrderId}"

                Return localTransaction
            Catch ex As Exception
                ' The exception is logged and swallowed. Execution then drops to the final Return,
                ' and the partly filled object is discarded.
                ErrorLog.WriteErrorLog(ex)
            End Try

            ' A blank transaction with default values stands in for a failed conversion, so
            ' callers can add the result to a list without a Nothing check.
            Return New LormeTia.GiftCardTransaction()
        End Function

        ''' <summary>
        ''' Private, yet it still raises PropertyChanged through the same early-return pattern as
        ''' the public properties.
        ''' </summary>
        Private Property GiftEPayTranCode As eGIFTePayTranCode
            Get
                Return _GiftEPayTranCode
            End Get
            Set(value As eGIFTePayTranCode)
                ' The enum values are boxed and compared by value through Object.Equals, so
                ' assigning the current code again raises nothing.
                If Equals(_GiftEPayTranCode, value) Then Return
                _GiftEPayTranCode = value
                OnPropertyChanged(NameOf(GiftEPayTranCode))
            End Set
        End Property

        ''' <summary>
        ''' Integer id of the chosen row, with 0 until set; it is kept separately from
        ''' SelectedTransaction and nothing here syncs the two.
        ''' </summary>
        Public Property SelectedTransactionId As Integer
            Get
                Return _SelectedTransactionId
            End Get
            Set(value As Integer)
                ' Re-selecting the same id is a no-op, so bindings refresh only when the id really
                ' changes.
                If Equals(_SelectedTransactionId, value) Then Return
                _SelectedTransactionId = value
                OnPropertyChanged(NameOf(SelectedTransactionId))
            End Set
        End Property


        ''' <summary>
        ''' The selected log entry, Nothing until the view or code assigns one.
        ''' </summary>
        Public Property SelectedTransaction As GiftCardServerLog
            Get
                Return _SelectedTransaction
            End Get
            Set(value As GiftCardServerLog)
                ' Object.Equals treats two Nothing values as equal and otherwise defers to the log
                ' type's Equals, which is reference equality unless that type overrides it.
                If Equals(_SelectedTransaction, value) Then Return
                _SelectedTransaction = value
                OnPropertyChanged(NameOf(SelectedTransaction))
            End Set
        End Property

        ''' <summary>
        ''' Fixed user-facing text; it refers to an override button, which the screen must offer for
        ''' the message to make sense.
        ''' </summary>
        Private Const DuplicateTransactionMessage As String =
                "The payment processor has reported that this may be a duplicate transaction. A duplicate transaction error occurs when the same card number is used to process a transaction for the same amount in the same batch. If you are sure that this isn't a duplicate, click the override button."

        ''' <summary>
        ''' Backing store for VoidTransactionConfirmCommand, Nothing until a command is assigned.
        ''' </summary>
        Private _VoidTransactionConfirmCommand As ICommand

        ''' <summary>
        ''' The command properties are settable and notify on change, so a binding picks up a
        ''' command assigned after the view has bound to this model.
        ''' </summary>
        Public Property VoidTransactionConfirmCommand As ICommand
            Get
                Return _VoidTransactionConfirmCommand
            End Get
            Set(value As ICommand)
                ' Commands are compared by reference through Object.Equals, so assigning the same
                ' instance again is ignored, while a new instance raises a notification.
                If Equals(_VoidTransactionConfirmCommand, value) Then Return
                _VoidTransactionConfirmCommand = value
                OnPropertyChanged(NameOf(VoidTransactionConfirmCommand))
            End Set
        End Property

        Private _VoidTransactionCancelCommand As ICommand

        Public Property VoidTransactionCancelCommand As ICommand
            Get
                Return _VoidTransactionCancelCommand
            End Get
            Set(value As ICommand)
                If Equals(_VoidTransactionCancelCommand, value) Then Return
                _VoidTransactionCancelCommand = value
                OnPropertyChanged(NameOf(VoidTransactionCancelCommand))
            End Set
        End Property

        Private _VoidCloudTransactionCommand As ICommand

        ''' <summary>
        ''' Same notify-on-change pattern as the other command properties; the UI holds Nothing
        ''' until a command is set.
        ''' </summary>
        Public Property VoidCloudTransactionCommand As ICommand
            Get
                Return _VoidCloudTransactionCommand
            End Get
            Set(value As ICommand)
                If Equals(_VoidCloudTransactionCommand, value) Then Return
                _VoidCloudTransactionCommand = value
                OnPropertyChanged(NameOf(VoidCloudTransactionCommand))
            End Set
        End Property

        Private _PrintCustomerReceiptCommand As ICommand

        ''' <summary>
        ''' Bound command for printing a customer receipt, with the same assign-once-notify
        ''' behaviour.
        ''' </summary>
        Public Property PrintCustomerReceiptCommand As ICommand
            Get
                Return _PrintCustomerReceiptCommand
            End Get
            Set(value As ICommand)
                If Equals(_PrintCustomerReceiptCommand, value) Then Return
                _PrintCustomerReceiptCommand = value
                OnPropertyChanged(NameOf(PrintCustomerReceiptCommand))
            End Set
        End Property

        Private _MainButtonCommand As ICommand

        ''' <summary>
        ''' Bound command for the main button; reassigning a different command swaps the button's
        ''' action through the notification.
        ''' </summary>
        Public Property MainButtonCommand As ICommand
            Get
                Return _MainButtonCommand
            End Get
            Set(value As ICommand)
                If Equals(_MainButtonCommand, value) Then Return
                _MainButtonCommand = value
                OnPropertyChanged(NameOf(MainButtonCommand))
            End Set
        End Property

        Private _GiftCardsLogVoidShowConfirmationCommand As ICommand

        ''' <summary>
        ''' Bound command for showing a void confirmation from the log, same setter pattern.
        ''' </summary>
        Public Property GiftCardsLogVoidShowConfirmationCommand As ICommand
            Get
                Return _GiftCardsLogVoidShowConfirmationCommand
            End Get
            Set(value As ICommand)
                If Equals(_GiftCardsLogVoidShowConfirmationCommand, value) Then Return
                _GiftCardsLogVoidShowConfirmationCommand = value
                OnPropertyChanged(NameOf(GiftCardsLogVoidShowConfirmationCommand))
            End Set
        End Property

#Region " Properties"

        Private _PrintReceiptButtonEnabled As Boolean

        ''' <summary>
        ''' Boolean flags like this one compare with = and notify only when the flag flips, which
        ''' keeps repeated enable or disable calls from redrawing the button.
        ''' </summary>
        Public Property PrintReceiptButtonEnabled() As Boolean
            Get
                Return _PrintReceiptButtonEnabled
            End Get
            Set(ByVal value As Boolean)
                If _PrintReceiptButtonEnabled = value Then Return
                _PrintReceiptButtonEnabled = value
                OnPropertyChanged(NameOf(PrintReceiptButtonEnabled))
            End Set
        End Property


        Private _PrintStatusButtonEnabled As Boolean

        Public Property PrintStatusButtonEnabled() As Boolean
            Get
                Return _PrintStatusButtonEnabled
            End Get
            Set(ByVal value As Boolean)
                If _PrintStatusButtonEnabled = value Then Return
                _PrintStatusButtonEnabled = value
                OnPropertyChanged(NameOf(PrintStatusButtonEnabled))
            End Set
        End Property


        Private _PleaseWaitHeaderText As String

        Public Property PleaseWaitHeaderText() As String
            Get
                Return _PleaseWaitHeaderText
            End Get
            Set(ByVal value As String)
                ' The ordinal comparison is case-sensitive, so changing only the letter case of
                ' the header still raises a notification; Nothing and an empty string count as
                ' different.
                If String.Equals(_PleaseWaitHeaderText, value, StringComparison.Ordinal) Then Return
                _PleaseWaitHeaderText = value
                OnPropertyChanged(NameOf(PleaseWaitHeaderText))
            End Set
        End Property


        Private _PleaseWaitCreditCardTerminalVisible As Boolean

        Public Property PleaseWaitCreditCardTerminalVisible() As Boolean
            Get
                Return _PleaseWaitCreditCardTerminalVisible
            End Get
            Set(ByVal value As Boolean)
                If _PleaseWaitCreditCardTerminalVisible = value Then Return
                _PleaseWaitCreditCardTerminalVisible = value
                OnPropertyChanged(NameOf(PleaseWaitCreditCardTerminalVisible))
            End Set
        End Property


        Private _GiftCardServerLog As ObservableCollection(Of GiftCardServerLog)

        ''' <summary>
        ''' Replacing the whole collection raises this property's notification. Adding or removing
        ''' items raises only the collection's own change events, which bound lists observe
        ''' directly.
        ''' </summary>
        Public Property GiftCardServerLog As ObservableCollection(Of GiftCardServerLog)
            Get
                Return _GiftCardServerLog
            End Get
            Set(value As ObservableCollection(Of GiftCardServerLog))
                ' The comparison uses reference equality for the collection, so assigning a new
                ' collection with identical items still notifies.
                If Equals(_GiftCardServerLog, value) Then Return
                _GiftCardServerLog = value
                OnPropertyChanged(NameOf(GiftCardServerLog))
            End Set
        End Property


        Private _GiftCardReturnEnabled As Boolean

        Public Property GiftCardReturnEnabled() As Boolean
            Get
                Return _GiftCardReturnEnabled
            End Get
            Set(ByVal value As Boolean)
                If _GiftCardReturnEnabled = value Then Return
                _GiftCardReturnEnabled = value
                OnPropertyChanged(NameOf(GiftCardReturnEnabled))
            End Set
        End Property


        Private _ResponseIconData As String

        ''' <summary>
        ''' Holds SVG path text for the result icon; the two path constants above are strings of the
        ''' kind this property carries.
        ''' </summary>
        Public Property ResponseIconData() As String
            Get
                Return _ResponseIconData
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseIconData, value, StringComparison.Ordinal) Then Return
                _ResponseIconData = value
                OnPropertyChanged(NameOf(ResponseIconData))
            End Set
        End Property


        Private _ResponseFooterText As String

        Public Property ResponseFooterText() As String
            Get
                Return _ResponseFooterText
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseFooterText, value, StringComparison.Ordinal) Then Return
                _ResponseFooterText = value
                OnPropertyChanged(NameOf(ResponseFooterText))
            End Set
        End Property


        Private _TransactionResultHeaderText As String

        Public Property TransactionResultHeaderText() As String
            Get
                Return _TransactionResultHeaderText
            End Get
            Set(ByVal value As String)
                If String.Equals(_TransactionResultHeaderText, value, StringComparison.Ordinal) Then Return
                _TransactionResultHeaderText = value
                OnPropertyChanged(NameOf(TransactionResultHeaderText))
            End Set
        End Property


        Private _ResponseFieldText1 As String

        ''' <summary>
        ''' The ResponseFieldText and ResponseFieldValue properties form label and value pairs
        ''' numbered 1 to 7 for the result panel; each pair notifies independently.
        ''' </summary>
        Public Property ResponseFieldText1() As String
            Get
                Return _ResponseFieldText1
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseFieldText1, value, StringComparison.Ordinal) Then Return
                _ResponseFieldText1 = value
                OnPropertyChanged(NameOf(ResponseFieldText1))
            End Set
        End Property


        Private _ResponseFieldValue1 As String

        Public Property ResponseFieldValue1() As String
            Get
                Return _ResponseFieldValue1
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseFieldValue1, value, StringComparison.Ordinal) Then Return
                _ResponseFieldValue1 = value
                OnPropertyChanged(NameOf(ResponseFieldValue1))
            End Set
        End Property


        Private _ResponseFieldText2 As String

        Public Property ResponseFieldText2() As String
            Get
                Return _ResponseFieldText2
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseFieldText2, value, StringComparison.Ordinal) Then Return
                _ResponseFieldText2 = value
                OnPropertyChanged(NameOf(ResponseFieldText2))
            End Set
        End Property


        Private _ResponseFieldValue2 As String

        Public Property ResponseFieldValue2() As String
            Get
                Return _ResponseFieldValue2
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseFieldValue2, value, StringComparison.Ordinal) Then Return
                _ResponseFieldValue2 = value
                OnPropertyChanged(NameOf(ResponseFieldValue2))
            End Set
        End Property


        Private _ResponseFieldText3 As String

        Public Property ResponseFieldText3() As String
            Get
                Return _ResponseFieldText3
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseFieldText3, value, StringComparison.Ordinal) Then Return
                _ResponseFieldText3 = value
                OnPropertyChanged(NameOf(ResponseFieldText3))
            End Set
        End Property


        Private _ResponseFieldValue3 As String

        Public Property ResponseFieldValue3() As String
            Get
                Return _ResponseFieldValue3
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseFieldValue3, value, StringComparison.Ordinal) Then Return
                _ResponseFieldValue3 = value
                OnPropertyChanged(NameOf(ResponseFieldValue3))
            End Set
        End Property


        Private _ResponseFieldText4 As String

        Public Property ResponseFieldText4() As String
            Get
                Return _ResponseFieldText4
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseFieldText4, value, StringComparison.Ordinal) Then Return
                _ResponseFieldText4 = value
                OnPropertyChanged(NameOf(ResponseFieldText4))
            End Set
        End Property


        Private _ResponseFieldValue4 As String

        Public Property ResponseFieldValue4() As String
            Get
                Return _ResponseFieldValue4
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseFieldValue4, value, StringComparison.Ordinal) Then Return
                _ResponseFieldValue4 = value
                OnPropertyChanged(NameOf(ResponseFieldValue4))
            End Set
        End Property


        Private _ResponseFieldText6 As String

        Public Property ResponseFieldText6() As String
            Get
                Return _ResponseFieldText6
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseFieldText6, value, StringComparison.Ordinal) Then Return
                _ResponseFieldText6 = value
                OnPropertyChanged(NameOf(ResponseFieldText6))
            End Set
        End Property


        Private _ResponseFieldValue6 As String

        Public Property ResponseFieldValue6() As String
            Get
                Return _ResponseFieldValue6
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseFieldValue6, value, StringComparison.Ordinal) Then Return
                _ResponseFieldValue6 = value
                OnPropertyChanged(NameOf(ResponseFieldValue6))
            End Set
        End Property


        Private _ResponseFieldText7 As String

        Public Property ResponseFieldText7() As String
            Get
                Return _ResponseFieldText7
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseFieldText7, value, StringComparison.Ordinal) Then Return
                _ResponseFieldText7 = value
                OnPropertyChanged(NameOf(ResponseFieldText7))
            End Set
        End Property


        Private _ResponseFieldValue7 As String

        Public Property ResponseFieldValue7() As String
            Get
                Return _ResponseFieldValue7
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseFieldValue7, value, StringComparison.Ordinal) Then Return
                _ResponseFieldValue7 = value
                OnPropertyChanged(NameOf(ResponseFieldValue7))
            End Set
        End Property


        Private _ResponseFieldText5 As String

        ''' <summary>
        ''' Pair 5 is declared after pair 7. Declaration order has no effect on binding, which goes
        ''' by property name.
        ''' </summary>
        Public Property ResponseFieldText5() As String
            Get
                Return _ResponseFieldText5
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseFieldText5, value, StringComparison.Ordinal) Then Return
                _ResponseFieldText5 = value
                OnPropertyChanged(NameOf(ResponseFieldText5))
            End Set
        End Property


        Private _ResponseFieldValue5 As String

        Public Property ResponseFieldValue5() As String
            Get
                Return _ResponseFieldValue5
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResponseFieldValue5, value, StringComparison.Ordinal) Then Return
                _ResponseFieldValue5 = value
                OnPropertyChanged(NameOf(ResponseFieldValue5))
            End Set
        End Property


        Private _ResultsBackgroundColor As String

        ''' <summary>
        ''' Result colours are held as text, like the colour names the conversion gives to
        ''' transaction rows, and notify with the same ordinal check.
        ''' </summary>
        Public Property ResultsBackgroundColor() As String
            Get
                Return _ResultsBackgroundColor
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResultsBackgroundColor, value, StringComparison.Ordinal) Then Return
                _ResultsBackgroundColor = value
                OnPropertyChanged(NameOf(ResultsBackgroundColor))
            End Set
        End Property


        Private _ResultsForegroundColor As String

        Public Property ResultsForegroundColor() As String
            Get
                Return _ResultsForegroundColor
            End Get
            Set(ByVal value As String)
                If String.Equals(_ResultsForegroundColor, value, StringComparison.Ordinal) Then Return
                _ResultsForegroundColor = value
                OnPropertyChanged(NameOf(ResultsForegroundColor))
            End Set
        End Property


        Private _GiftCardCanSwipe As Boolean

        ''' <summary>
        ''' Flag bound to whether a card can be swiped, notifying only on change.
        ''' </summary>
        Public Property GiftCardCanSwipe() As Boolean
            Get
                Return _GiftCardCanSwipe
            End Get
            Set(ByVal value As Boolean)
                If _GiftCardCanSwipe = value Then Return
                _GiftCardCanSwipe = value
                OnPropertyChanged(NameOf(GiftCardCanSwipe))
            End Set
        End Property


        Private _OrderIdToPrint As Integer

        ''' <summary>
        ''' Starts at 0 until set, and resetting the same order id raises nothing.
        ''' </summary>
        Public Property OrderIdToPrint() As Integer
            Get
                Return _OrderIdToPrint
            End Get
            Set(ByVal value As Integer)
                If _OrderIdToPrint = value Then Return
                _OrderIdToPrint = value
                OnPropertyChanged(NameOf(OrderIdToPrint))
            End Set
        End Property


        ''' <summary>
        ''' These fields have no property wrapper in the code shown here. Writing one directly
        ''' raises no change notification; only setters that call OnPropertyChanged refresh the
        ''' view.
        ''' </summary>
        Private _ActiveGiftCardInfo As LormeTia.GiftCard

        Private _ErrorText As String

        Private _DisableCardButtonEnabled As Boolean

        Private _CardNumberText As String

        Private _ExpiresText As String

        Private _ScreenMode As eGiftCardScreenMode

        Private _NumberPadHeader As String

        Private _NumberPadText As String

        Private _AmountText As String

        Private _ResponseVisible As Boolean

        Private _PleaseWaitVisible As Boolean

        Private _HideCardNumberBorderVisible As Boolean

        Private _ContinueKeyboardEntryVisible As Boolean

        Private _SettleButtonVisible As Boolean

        Private _InputMethodArrowVisible As Boolean

        Private _EnableDisableGiftCardVisible As Boolean

        Private _GiftCardTransactionsButtonVisible As Boolean

        Private _ResponseFooterVisible As Boolean

        Private _GiftCardServiceLogVisible As Boolean

        Private _GiftCardLogButtonVisible As Boolean

        Private _GiftCardReturnVisible As Boolean

        Private _GiftCardCashOutVisible As Boolean

        Private _ResponseButtonsVisible As Boolean

        Private _OverrideDuplicateVisible As Boolean

        Private _GiftCardStatusVisible As Boolean

        ' General Error Message for % invalid entry(s)
        Private _ErrorVisible As Boolean
        ''' <summary>
        ''' These per-field error flags sit alongside the general _ErrorVisible flag, one each for
        ''' card number, expiry and number pad entry.
        ''' </summary>
        Private _CardNumberErrorVisible As Boolean
        Private _ExpiresErrorVisible As Boolean
        Private _NumberPadErrorVisible As Boolean

        Private _ExpiresFieldVisible As Boolean

        Private _AmountFieldVisible As Boolean

        Private _AmountErrorVisible As Boolean

        Private _NumberPadVisible As Boolean

        Private _GiftCardDeactivateVisible As Boolean

        ''' <summary>
        ''' Starts False, like every Boolean field here, until code sets it.
        ''' </summary>
        Private _GiftCardLogVoidConfirmVisible As Boolean

#End Region ' Properties

    End Class
End Namespace
