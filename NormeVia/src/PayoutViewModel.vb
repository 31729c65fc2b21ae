' Drives a cash payout screen where the operator picks a reason and a recipient, types an amount
' on a number pad, and saves. Reason and recipient clicks store their ids on PayoutInfo. Number
' pad presses arrive through MainButtonClickedCommand as string ids. Each of these paths ends in
' SetSavePayoutButton, which allows saving only when both ids are positive and the amount text is
' numeric. InitialSetup loads the input limit, the print flag and both pick lists; it runs in the
' constructor and again on each ViewModelInitialSetupMessage. StartOver resets PayoutInfo and the
' amount for a new user and drawer, and a save posts the payout, may print a receipt, opens the
' drawer and hides the screen.
Imports LormeTia
Imports LormeTia.Enums
Imports ZenraRexSharedClasses
Imports SettingsHelpers
Imports SettingsHelpers.ErrorLog
Imports System.Threading.Tasks
Imports System.Windows.Input
Imports PosExtensions
Imports PosExtensions.Utilities
Imports PosExtensions.MiniReportFormat
Imports NormeVia.ViewModels.Base
Imports System.Collections.ObjectModel
Imports NormeVia.ViewModels
Imports System.Windows.Markup
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.Input
Imports Microsoft.VisualBasic
Imports Xamarin.Essentials
Imports Xamarin.Forms

Partial Public Class PayoutViewModel
    Inherits BaseViewModel


    '------------------------ INITIAL SETUP
    Private _printPayoutConfirmation As Boolean
    Private _currentUserId As Integer
    Private _cashDrawerId As Integer
    ''' <summary>
    ''' Maximum length of PayoutAmountText; once the text is this long, digit presses are refused
    ''' and the amount error is shown. A limit of zero refuses every digit.
    ''' </summary>
    Private _numberPadInputLimit As Integer
    ''' <summary>
    ''' True while a save is in progress, so a second press of the save button is ignored until the
    ''' Finally block in MainButtonClicked clears it.
    ''' </summary>
    Private _savingPayout As Boolean


    ''' <summary>
    ''' Both gratuity reason ids are read from settings and passed to the payout reason request in
    ''' InitialSetup.
    ''' </summary>
    Private _serverGratuityPayoutReasonId As Integer
    Private _driverGratuityPayoutReasonId As Integer

#Region " NOTIFY PROPERTY CHANGED - OBSERVABLE PROPS "
    REM button click commands
    Private _PayoutReasonCommand As ICommand
    Public Property PayoutReasonCommand() As ICommand
        Get
            Return _PayoutReasonCommand
        End Get
        Set(value As ICommand)
            ' Each setter returns early when the value is equal, so bindings get no change notice
            ' for a set that changes nothing.
            If Object.Equals(_PayoutReasonCommand, value) Then Return
            _PayoutReasonCommand = value
            OnPropertyChanged(NameOf(PayoutReasonCommand))
        End Set
    End Property
    Private _PayoutRecipientCommand As ICommand
    Public Property PayoutRecipientCommand() As ICommand
        Get
            Return _PayoutRecipientCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_PayoutRecipientCommand, value) Then Return
            _PayoutRecipientCommand = value
            OnPropertyChanged(NameOf(PayoutRecipientCommand))
        End Set
    End Property
    Private _SavePayoutButtonEnabled As Boolean
    Public Property SavePayoutButtonEnabled As Boolean
        Get
            Return _SavePayoutButtonEnabled
        End Get
        Set(value As Boolean)
            If _SavePayoutButtonEnabled = value Then Return
            _SavePayoutButtonEnabled = value
            OnPropertyChanged(NameOf(SavePayoutButtonEnabled))
        End Set
    End Property
    Private _PayoutAmountErrorVisible As Boolean
    Public Property PayoutAmountErrorVisible As Boolean
        Get
            Return _PayoutAmountErrorVisible
        End Get
        Set(value As Boolean)
            If _PayoutAmountErrorVisible = value Then Return
            _PayoutAmountErrorVisible = value
            OnPropertyChanged(NameOf(PayoutAmountErrorVisible))
        End Set
    End Property
    Private _PayoutAmountText As String
    Public Property PayoutAmountText As String
        Get
            Return _PayoutAmountText
        End Get
        Set(value As String)
            ' Ordinal comparison, so only an exact character match counts as unchanged.
            If String.Equals(_PayoutAmountText, value, StringComparison.Ordinal) Then Return
            _PayoutAmountText = value
            OnPropertyChanged(NameOf(PayoutAmountText))
        End Set
    End Property
    Private _PayoutReasons As ObservableCollection(Of PaidOutReason)
    Public Property PayoutReasons As ObservableCollection(Of PaidOutReason)
        Get
            Return _PayoutReasons
        End Get
        Set(value As ObservableCollection(Of PaidOutReason))
            If Object.Equals(_PayoutReasons, value) Then Return
            _PayoutReasons = value
            OnPropertyChanged(NameOf(PayoutReasons))
        End Set
    End Property
    Private _PayoutRecipients As ObservableCollection(Of PaidOutVendor)
    Public Property PayoutRecipients As ObservableCollection(Of PaidOutVendor)
        Get
            Return _PayoutRecipients
        End Get
        Set(value As ObservableCollection(Of PaidOutVendor))
            If Object.Equals(_PayoutRecipients, value) Then Return
            _PayoutRecipients = value
            OnPropertyChanged(NameOf(PayoutRecipients))
        End Set
    End Property
    Private _PayoutInfo As PaidOutTransaction
    Public Property PayoutInfo As PaidOutTransaction
        Get
            Return _PayoutInfo
        End Get
        Set(value As PaidOutTransaction)
            If Object.Equals(_PayoutInfo, value) Then Return
            _PayoutInfo = value
            OnPropertyChanged(NameOf(PayoutInfo))
        End Set
    End Property
    Private _MainButtonClickedCommand As ICommand
    Public Property MainButtonClickedCommand As ICommand
        Get
            Return _MainButtonClickedCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_MainButtonClickedCommand, value) Then Return
            _MainButtonClickedCommand = value
            OnPropertyChanged(NameOf(MainButtonClickedCommand))
        End Set
    End Property


#End Region

    Public Sub New()
        Try
            ' Re-runs InitialSetup whenever the setup message is sent, so settings and lists can
            ' be reloaded without building a new view model.
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Async Sub(r, x)
                                                                                              Await InitialSetup()
                                                                                          End Sub)


            ' Backing fields are set directly, so no change notices are raised during
            ' construction; StartOver later replaces PayoutInfo through its property.
            _PayoutInfo = New PaidOutTransaction()
            _PayoutReasons = New ObservableCollection(Of PaidOutReason)
            _PayoutRecipients = New ObservableCollection(Of PaidOutVendor)

#Region " COMMANDS and BUTTON CLICK EVENTS "
            MainButtonClickedCommand = New RelayCommand(Of String)(Async Sub(x) Await MainButtonClicked(x))

            PayoutReasonCommand = New RelayCommand(Of Object)(Sub(x) PayoutReasonClicked(x))
            PayoutRecipientCommand = New RelayCommand(Of Object)(Sub(x) PayoutRecipientClicked(x))

#End Region

#Region " INITIAL SETUP "
            ' Blocks the constructor until InitialSetup finishes on a pool thread, so the limit,
            ' print flag and lists are filled in when construction returns.
            Dim initialSetupResult = Task.Run(Async Function() As Task(Of Boolean)
                                                  Return Await InitialSetup()
                                              End Function).Result

#End Region

        Catch ex As Exception
            WriteErrorLog(ex, ".ctor")
        End Try

    End Sub

    Public Sub StartOver(userId As Integer, cashDrawer As Integer)
        Try

            ' Builds a fresh transaction for the given user and drawer. The reason and recipient
            ' ids are left unset, so saving stays disabled until both are picked.
            PayoutInfo = New PaidOutTransaction With {
                    .UserId = userId,
                    .CashDrawerId = cashDrawer,
                    .Notes = String.Empty,
                    .TerminalId = CInt(MiscUtilities.GetPosStationId()),
                    .Void = False,
                    .DrawerReset = False,
                    .Archived = False,
                    .DrawerResetId = 0
            }

            PayoutAmountText = String.Empty
            PayoutAmountErrorVisible = False
            ' Disabled because the new transaction has no reason, recipient or amount yet.
            SavePayoutButtonEnabled = False

        Catch ex As Exception
            WriteErrorLog(ex, "StartOver")
        End Try
    End Sub

    Public Sub PayoutReasonClicked(payoutReasonId As Integer)
        Try
            PayoutInfo.PaidOutReasonId = payoutReasonId

            SetSavePayoutButton()
        Catch ex As Exception
            WriteErrorLog(ex, "PayoutReasonClicked")
        End Try
    End Sub

    Public Sub PayoutRecipientClicked(payoutRecipientId As Integer)
        Try
            PayoutInfo.PaidOutVendorId = payoutRecipientId
            SetSavePayoutButton()
        Catch ex As Exception
            WriteErrorLog(ex, "PayoutRecipientClicked")
        End Try
    End Sub

    Private Sub SetSavePayoutButton()
        Try
            ' For example, reason 3, recipient 7 and text "12.50" enable saving. An empty text
            ' fails IsNumeric and disables it, as does an id still missing or zero.
            SavePayoutButtonEnabled = PayoutInfo.PaidOutReasonId.GetValueOrDefault() > 0 AndAlso
                                            PayoutInfo.PaidOutVendorId.GetValueOrDefault() > 0 AndAlso
                                            IsNumeric(_PayoutAmountText)

        Catch ex As Exception
            WriteErrorLog(ex, "SetSavePayoutButton")
        End Try
    End Sub

    Public Async Function InitialSetup() As Task(Of Boolean)
        Try
            ' The settings are read before the reason request because the two gratuity ids are
            ' passed into that request.
            _serverGratuityPayoutReasonId = Await GetNumericSetting("ServerGratuityPayoutReasonId")
            _driverGratuityPayoutReasonId = Await GetNumericSetting("DriverGratuityPayoutReasonId")
            _numberPadInputLimit = Await GetNumericSetting("NumberPadInputLimit")

            _printPayoutConfirmation = Await GetBooleanSetting("PrintPayoutConfirmation")

            Dim payoutReasons = Await HttpClient.PayoutReasons(_serverGratuityPayoutReasonId, _driverGratuityPayoutReasonId, False)
            ' Each list is replaced as a new collection through its property, so bindings get a
            ' single change notice rather than one per item.
            Me.PayoutReasons = New ObservableCollection(Of PaidOutReason)(payoutReasons)


            Dim payoutRecipients = Await HttpClient.PayoutRecipients()
            Me.PayoutRecipients = New ObservableCollection(Of PaidOutVendor)(payoutRecipients)

        Catch ex As Exception
            ' A failure at any step keeps whatever earlier steps and earlier runs already loaded.
            WriteErrorLog(ex, "InitialSetup")

        End Try

    End Function

#Region " BUTTON CLICK EVENTS "

    Private Async Function MainButtonClicked(buttonId As String) As Task

        Try
            ' Cleared on every press, so the error shows only right after the press that was
            ' refused.
            PayoutAmountErrorVisible = False

            Select Case buttonId
                Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0"
                    Dim strInputAmount As String = ""
                    ' The length of the displayed text is compared, and Len treats a Nothing text
                    ' as length 0.
                    If Len(PayoutAmountText) < _numberPadInputLimit Then
                        strInputAmount = _PayoutAmountText + buttonId.ToString()
                        ' With a string digit, "+ 48" is numeric addition in VB, so "5" becomes 5
                        ' + 48 = 53 before it is handed to CurrencyField.
                        PayoutAmountText = _settleScreenClasses.CurrencyField(strInputAmount, buttonId + 48, False)
                    Else
                        PayoutAmountErrorVisible = True
                    End If

                Case "100"
                    ' Ignores repeated save presses while one save is still running.
                    If _savingPayout Then Exit Select
                    _savingPayout = True
                    SavePayoutButtonEnabled = False
                    Try

                    ' The amount is parsed from the displayed text. A parse failure still runs the
                    ' Finally block before the outer handler logs it.
                    PayoutInfo.PaidOutAmount = CDbl(_PayoutAmountText)
                    PayoutInfo.TimeDateStamp = Now
                    ' The station id is read again at save time, replacing the value StartOver
                    ' set.
                    PayoutInfo.TerminalId = MiscUtilities.GetPosStationId()

                    ' The steps run in order: post, then optional print, then drawer, then pole
                    ' display. If the post throws, nothing is printed, the drawer stays shut and
                    ' the screen stays visible.
                    Await HttpClient.AddPayout(PayoutInfo)
                    If _printPayoutConfirmation Then Await PrintPayoutReport()
                    Await OpenCashDrawer()

                    'make pole pos call 
                    PoleDisplayOutput(Await Dataservice.GetLocalTranslation("CASH PAYOUT", 99),
                                              Await Dataservice.GetLocalTranslation("DRAWER OPEN", 99), False)

                    ' The screen is hidden only after every earlier step has succeeded.
                    ServiceReferences.MainWindowRef.PayoutVisible = False
                    Finally
                        _savingPayout = False
                        ' Re-evaluates the save button from the current ids and text, since it was
                        ' forced off at the start of the save.
                        SetSavePayoutButton()
                    End Try

                Case "99"
                    'CL = Clear        
                    PayoutAmountText = ""

                Case "EDITNOTES"


                    ' Opens the on-screen keyboard titled for the payout note, seeded with the
                    ' current PayoutInfo.Notes text.
                    ShowKeyboard(5, "PAYOUT NOTE", 20, "", PayoutInfo.Notes, 0, False)
                Case "CANCELPAYOUT"

                    ServiceReferences.MainWindowRef.PayoutVisible = False

            End Select

            ' Recomputed after every press; for example, after "99" clears the text, the empty
            ' amount disables saving.
            SetSavePayoutButton()

        Catch ex As Exception
            WriteErrorLog(ex, NameOf(MainButtonClicked))
        End Try
    End Function


#End Region


    Private Async Function PrintPayoutReport() As Task
        ' Builds the receipt as one string of 40-column centred lines separated by carriage
        ' returns, then prints it in a single call.
        Dim strReportText As String = String.Empty
        Try
            strReportText = String.Empty

            strReportText += MiniReportHeader(Dataservice.MiniReportHeaderText, TT_CASHPAIDOUT, "")

            strReportText += vbCr

            ' The employee name is looked up by the transaction's user id. If no user matches, the
            ' line reads "server name error".
            strReportText += CenterLineRpt(Await _translations.TranStr(eScreenID.MainNav, "EMPLOYEE:") &
                                              ": " & Dataservice.Users.Where(Function(x) x.UserId =
                                                                                          PayoutInfo.UserId.GetValueOrDefault()).Select(Function(i) i.FullNameFirstLast).DefaultIfEmpty("server name error").FirstOrDefault(), 40)

            strReportText += vbCr & vbCrLf

            ' Reason and recipient names come from the lists loaded by InitialSetup. An id with no
            ' match gives Nothing, which concatenates as an empty name.
            strReportText += CenterLineRpt(Await _translations.TranStr(eScreenID.MainNav, "PAID OUT REASON") &
                                              ": " & _PayoutReasons.Where(Function(x) x.PaidOutReasonId =
                                                                                     PayoutInfo.PaidOutReasonId.GetValueOrDefault()).Select(Function(i) i.PaidOutReason1).FirstOrDefault(), 40)

            strReportText += vbCr & vbCrLf

            strReportText += CenterLineRpt(Await _translations.TranStr(eScreenID.MainNav, "RECIPIENT") &
                                              ": " & _PayoutRecipients.Where(Function(x) x.PaidOutVendorId =
                                                                                        PayoutInfo.PaidOutVendorId.GetValueOrDefault()).Select(Function(i) i.PaidOutVendor1).FirstOrDefault(), 40)

            strReportText += vbCr & vbCrLf

            ' The notes line is added only when notes were entered; Len returns 0 for Nothing.
            If Len(PayoutInfo.Notes) > 0 Then
                strReportText += CenterLineRpt(Await _translations.TranStr(eScreenID.MainNav, "NOTES") & ": " & PayoutInfo.Notes, 40)
            End If

            strReportText += vbCr & vbCrLf

            ' The amount is formatted from the displayed text, the same text that CDbl parsed for
            ' PaidOutAmount.
            strReportText += CenterLineRpt(Await _translations.TranStr(eScreenID.MainNav, "AMOUNT") &
                                           ": " & FormatCurrency(_PayoutAmountText), 40)

            strReportText += vbCr & vbCrLf
            strReportText += vbCr & DashedLineRpt
            strReportText += vbCr & CenterLineRpt(Now.ToString(), 40)

            REM signature line placeholder for employee
            strReportText += vbCr & CenterLineRpt("--------------------------------------", 40)

            ' Errors are logged here and not rethrown, so a print failure does not stop
            ' MainButtonClicked from opening the drawer.
            PrintMiniReport(strReportText, "cash payout report")

        Catch ex As Exception
            WriteErrorLog(ex, NameOf(PrintPayoutReport))
        End Try
    End Function

End Class
