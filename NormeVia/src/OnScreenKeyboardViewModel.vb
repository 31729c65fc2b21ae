' Backs the on-screen text keyboard and its price number pad, which many screens use to collect
' one piece of text. InitialSetup loads device settings, the tax rate list and the prep printer
' list. It runs once from the constructor and again whenever a ViewModelInitialSetupMessage
' arrives. Each use begins with StartOver, which sets the header, target type, starting text,
' order id and item GUID, and resets the error and price state. Key presses edit ItemName through
' KeyboardButtonClicked. Enter goes to KeyboardEnterClicked, which either switches misc items and
' tips to price entry or calls ItemEntered; the number pad handled by MainButtonClicked then
' builds the price and submits it.
Imports LormeTia
Imports LormeTia.Enums
Imports CommunityToolkit.Mvvm.Input
Imports PosExtensions.WordFilters
Imports PosExtensions
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.SmsEditor
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Messaging
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Partial Public Class OnScreenKeyboardViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' This ViewModel handles showing the keyboard with various inputs and headers
    ''' </summary>
    ''' 

#Region "Private Variables"
    ''' <summary>
    ''' Header as set by StartOver. KeyboardEnterClicked replaces HeaderText with a price prompt,
    ''' and button 201 restores it from here.
    ''' </summary>
    Dim _originalHeaderText As String
    ''' <summary>
    ''' The tax rate Id the price setting is set for. This tax rate will be automaticaaly selected for Modifiers and new items that have a price associated with them.
    ''' </summary>
    Private _defaultMiscItemTaxRateId As Integer
    ''' <summary>
    ''' The maximum number of characters that can be entered into the numberpad is set in the device settings table
    ''' </summary>
    Private _numberPadInputLimit As Integer
    ''' <summary>
    ''' When set, SetPrepPrinters preselects the prep printer with id 1.
    ''' </summary>
    Private _sendMiscItemsToPrep1 As Boolean
    ''' <summary>
    ''' from the device settings
    ''' </summary>
    Private _useDefaultMiscItemName As Boolean
    ''' <summary>
    ''' from the device settings
    ''' </summary>
    Private _defaultMiscItemName As String
    Dim _capsIcon As String
    ''' <summary>
    ''' Backing field for ItemName, written only through the ItemName setter so the character count
    ''' stays in step.
    ''' </summary>
    Dim _itemName As String
#End Region
#Region "Public Properties"
    ''' <summary>
    ''' True while the price number pad is shown: set by KeyboardEnterClicked for misc items and
    ''' tips, cleared by StartOver and by button 201.
    ''' </summary>
    Public Property PriceInfoVisible As Boolean
        Set(value As Boolean)
            If _PriceInfoVisible = value Then Return
            _PriceInfoVisible = value
            OnPropertyChanged()
        End Set
        Get
            Return _PriceInfoVisible
        End Get
    End Property
    Dim _PriceInfoVisible As Boolean
    ''' <summary>
    ''' This is rare but if not enough digits were added to the price for a modifier, this error displays
    ''' </summary>
    Public Property ItemPriceErrorVisible As Boolean
        Set(value As Boolean)
            If _ItemPriceErrorVisible = value Then Return
            _ItemPriceErrorVisible = value
            OnPropertyChanged()
        End Set
        Get
            Return _ItemPriceErrorVisible
        End Get
    End Property
    ''' <summary>
    ''' MainButtonClicked sets this when a digit arrives with the price already at
    ''' _numberPadInputLimit characters, or when submit is pressed with non-numeric text. It clears
    ''' it at the start of every button press, and StartOver clears it too.
    ''' </summary>
    Dim _ItemPriceErrorVisible As Boolean
    ''' <summary>
    ''' Set when Enter is pressed with a blank or whitespace-only name, except for AddUnnamedTab;
    ''' cleared by every key press and by StartOver.
    ''' </summary>
    Public Property ItemNameErrorVisible As Boolean
        Set(value As Boolean)
            If _ItemNameErrorVisible = value Then Return
            _ItemNameErrorVisible = value
            OnPropertyChanged()
        End Set
        Get
            Return _ItemNameErrorVisible
        End Get
    End Property
    Dim _ItemNameErrorVisible As Boolean
    Dim _CharacterCountDisplay As String
    ''' <summary>
    ''' Shown as "length/maximum" and rewritten only by the ItemName setter, e.g. "5/30" for a
    ''' five-character name with a limit of 30.
    ''' </summary>
    Public Property CharacterCountDisplay As String
        Set(value As String)
            If String.Equals(_CharacterCountDisplay, value, StringComparison.Ordinal) Then Return
            _CharacterCountDisplay = value
            OnPropertyChanged()
        End Set
        Get
            Return _CharacterCountDisplay
        End Get
    End Property

    ''' <summary>
    ''' StartOver disables both the printer and tax choices for AddTipToPayment and enables them for
    ''' every other type.
    ''' </summary>
    Public Property PrepPrintersEnabled As Boolean
        Set(value As Boolean)
            If _PrepPrintersEnabled = value Then Return
            _PrepPrintersEnabled = value
            OnPropertyChanged()
        End Set
        Get
            Return _PrepPrintersEnabled
        End Get
    End Property
    Dim _PrepPrintersEnabled As Boolean
    Public Property TaxRatesEnabled As Boolean
        Set(value As Boolean)
            If _TaxRatesEnabled = value Then Return
            _TaxRatesEnabled = value
            OnPropertyChanged()
        End Set
        Get
            Return _TaxRatesEnabled
        End Get
    End Property
    Dim _TaxRatesEnabled As Boolean
    Dim _OrderId As Integer
    ''' <summary>
    ''' Set from StartOver's lOrderId. ItemEntered uses it as the ticket id for bar-tab updates and
    ''' gift card voids, and as the guest id for GuestName.
    ''' </summary>
    Public Property OrderId As Integer
        Set(value As Integer)
            If _OrderId = value Then Return
            _OrderId = value
            OnPropertyChanged()
        End Set
        Get
            Return _OrderId
        End Get
    End Property
    Dim _PrintCustomerReceipt As Boolean
    ''' <summary>
    ''' To decide if a receipt needs to be printed after adding a misc item from the add misc items button.
    ''' </summary>
    Public Property PrintCustomerReceipt As Boolean
        Set(value As Boolean)
            If _PrintCustomerReceipt = value Then Return
            _PrintCustomerReceipt = value
            OnPropertyChanged()
        End Set
        Get
            Return _PrintCustomerReceipt
        End Get
    End Property
    Dim _OnScreenKeyboardType As LormeTia.Enums.eOnScreenKeyboardType


    ''' <summary>
    ''' Chooses what ItemEntered does with the text and whether Enter first asks for a price.
    ''' </summary>
    Public Property OnScreenKeyboardType As LormeTia.Enums.eOnScreenKeyboardType
        Set(value As LormeTia.Enums.eOnScreenKeyboardType)
            If _OnScreenKeyboardType = value Then Return
            _OnScreenKeyboardType = value
            OnPropertyChanged()
        End Set
        Get
            Return _OnScreenKeyboardType
        End Get
    End Property
    Dim _SelectedItemGUID As String
    ''' <summary>
    ''' Empty or Nothing means a new item and anything else a modifier of that item, as StartOver
    ''' derives; for AddTipToPayment it is passed on to AddMiscItem.
    ''' </summary>
    Public Property SelectedItemGUID As String
        Set(value As String)
            If String.Equals(_SelectedItemGUID, value, StringComparison.Ordinal) Then Return
            _SelectedItemGUID = value
            OnPropertyChanged()
        End Set
        Get
            Return _SelectedItemGUID
        End Get
    End Property

    ''' <summary>
    ''' The price entered for a modifier that has no price assigned to it in Modifiers
    ''' </summary>
    Dim _ItemPriceText As String
    ''' <summary>
    ''' Built digit by digit by MainButtonClicked through CurrencyField and cleared by StartOver and
    ''' button 99. ItemEntered converts it with CDbl only when IsNumeric accepts it.
    ''' </summary>
    Public Property ItemPriceText As String
        Set(value As String)
            If String.Equals(_ItemPriceText, value, StringComparison.Ordinal) Then Return
            _ItemPriceText = value
            OnPropertyChanged()
        End Set
        Get
            Return _ItemPriceText
        End Get
    End Property
    Dim _MainButtonClickedCommand As ICommand
    Public Property MainButtonClickedCommand As ICommand
        Set(value As ICommand)
            If Object.Equals(_MainButtonClickedCommand, value) Then Return
            _MainButtonClickedCommand = value
            OnPropertyChanged()
        End Set
        Get
            Return _MainButtonClickedCommand
        End Get
    End Property
    Dim _NewItemSelected As Boolean
    ''' <summary>
    ''' NewItemSelected and ModifierSelected are kept opposite: StartOver derives them from the item
    ''' GUID, and buttons 202 and 203 swap them.
    ''' </summary>
    Public Property NewItemSelected As Boolean
        Set(value As Boolean)
            If _NewItemSelected = value Then Return
            _NewItemSelected = value
            OnPropertyChanged()
        End Set
        Get
            Return _NewItemSelected
        End Get
    End Property
    Dim _ModifierSelected As Boolean
    Public Property ModifierSelected As Boolean
        Set(value As Boolean)
            If _ModifierSelected = value Then Return
            _ModifierSelected = value
            OnPropertyChanged()
        End Set
        Get
            Return _ModifierSelected
        End Get
    End Property
    Dim _NewItemButtonEnabled As Boolean
    ''' <summary>
    ''' Opposite of ModifierButtonEnabled; StartOver sets both from whether an item GUID was given.
    ''' </summary>
    Public Property NewItemButtonEnabled As Boolean
        Set(value As Boolean)
            If _NewItemButtonEnabled = value Then Return
            _NewItemButtonEnabled = value
            OnPropertyChanged()
        End Set
        Get
            Return _NewItemButtonEnabled
        End Get
    End Property
    Dim _ModifierButtonEnabled As Boolean
    Public Property ModifierButtonEnabled As Boolean
        Set(value As Boolean)
            If _ModifierButtonEnabled = value Then Return
            _ModifierButtonEnabled = value
            OnPropertyChanged()
        End Set
        Get
            Return _ModifierButtonEnabled
        End Get
    End Property
    Dim _PrepPrinters As New ObservableCollection(Of PrepPrinter)
    ''' <summary>
    ''' Replaced as a whole by SetPrepPrinters. The entry with id 0 is the do-not-print choice, and
    ''' PrepPrinterString reads ids 1 to 12 from this list.
    ''' </summary>
    Public Property PrepPrinters As ObservableCollection(Of PrepPrinter)
        Set(value As ObservableCollection(Of PrepPrinter))
            If Object.Equals(_PrepPrinters, value) Then Return
            _PrepPrinters = value
            OnPropertyChanged()
        End Set
        Get
            Return _PrepPrinters
        End Get
    End Property
    Dim _SelectedTaxRateID As Integer
    ''' <summary>
    ''' Passed to AddMiscItem. SetTaxRates sets it to the configured default when that rate is
    ''' listed, otherwise 1, and TaxRateSelected replaces it on a tap.
    ''' </summary>
    Public Property SelectedTaxRateID As Integer
        Set(value As Integer)
            If _SelectedTaxRateID = value Then Return
            _SelectedTaxRateID = value
            OnPropertyChanged()
        End Set
        Get
            Return _SelectedTaxRateID
        End Get
    End Property
    Dim _TaxRateSelectedCommand As ICommand
    Public Property TaxRateSelectedCommand As ICommand
        Set(value As ICommand)
            If Object.Equals(_TaxRateSelectedCommand, value) Then Return
            _TaxRateSelectedCommand = value
            OnPropertyChanged()
        End Set
        Get
            Return _TaxRateSelectedCommand
        End Get
    End Property
    Dim _PrepPrinterSelectedCommand As ICommand
    Public Property PrepPrinterSelectedCommand As ICommand
        Set(value As ICommand)
            If Object.Equals(_PrepPrinterSelectedCommand, value) Then Return
            _PrepPrinterSelectedCommand = value
            OnPropertyChanged()
        End Set
        Get
            Return _PrepPrinterSelectedCommand
        End Get
    End Property

    Dim _TaxRates As New ObservableCollection(Of Tax)
    Public Property TaxRates As ObservableCollection(Of Tax)
        Set(value As ObservableCollection(Of Tax))
            If Object.Equals(_TaxRates, value) Then Return
            _TaxRates = value
            OnPropertyChanged()
        End Set
        Get
            Return _TaxRates
        End Get
    End Property
    ''' <summary>
    ''' from the device settings
    ''' </summary>
    Dim _ItemNameMaximumLength As Integer
    ''' <summary>
    ''' Caps typing in KeyboardButtonClicked and is the denominator of CharacterCountDisplay;
    ''' StartOver sets it before ItemName so the new count uses the new limit.
    ''' </summary>
    Public Property ItemNameMaximumLength As Integer
        Set(value As Integer)
            If _ItemNameMaximumLength = value Then Return
            _ItemNameMaximumLength = value
            OnPropertyChanged()
        End Set
        Get
            Return _ItemNameMaximumLength
        End Get
    End Property
    ''' <summary>
    ''' The setter returns early on an equal value, so the character count is only recomputed when
    ''' the text actually changes.
    ''' </summary>
    Public Property ItemName As String
        Set(value As String)
            If String.Equals(_itemName, value, StringComparison.Ordinal) Then Return
            _itemName = value
            MyBase.OnPropertyChanged(NameOf(ItemName))
            CharacterCountDisplay = Len(ItemName) & "/" & ItemNameMaximumLength
        End Set
        Get
            Return _itemName
        End Get
    End Property
    Dim _KeyboardEnterClickedCommand As ICommand
    Public Property KeyboardEnterClickedCommand As ICommand
        Set(value As ICommand)
            If Object.Equals(_KeyboardEnterClickedCommand, value) Then Return
            _KeyboardEnterClickedCommand = value
            OnPropertyChanged()
        End Set
        Get
            Return _KeyboardEnterClickedCommand
        End Get
    End Property
    Dim _KeyboardButtonClickedCommand As ICommand
    Public Property KeyboardButtonClickedCommand As ICommand
        Set(value As ICommand)
            If Object.Equals(_KeyboardButtonClickedCommand, value) Then Return
            _KeyboardButtonClickedCommand = value
            OnPropertyChanged()
        End Set
        Get
            Return _KeyboardButtonClickedCommand
        End Get
    End Property
    Dim _HeaderText As String
    Public Property HeaderText As String
        Set(value As String)
            If String.Equals(_HeaderText, value, StringComparison.Ordinal) Then Return
            _HeaderText = value
            OnPropertyChanged()
        End Set
        Get
            Return _HeaderText
        End Get
    End Property
    Dim _ButtonClickCommand As ICommand
    Public Property ButtonClickCommand As ICommand
        Set(value As ICommand)
            If Object.Equals(_ButtonClickCommand, value) Then Return
            _ButtonClickCommand = value
            OnPropertyChanged()
        End Set
        Get
            Return _ButtonClickCommand
        End Get
    End Property
#End Region
#Region "Constructors"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        ' The messenger registration lets a later ViewModelInitialSetupMessage reload the settings
        ' and lists after construction.
        Try
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Async Sub(r, x)
                                                                                           Await InitialSetup()
                                                                                       End Sub)
            KeyboardButtonClickedCommand = New RelayCommand(Of Object)(AddressOf KeyboardButtonClicked)
            KeyboardEnterClickedCommand = New RelayCommand(Of Object)(AddressOf KeyboardEnterClicked)
            TaxRateSelectedCommand = New RelayCommand(Of Object)(AddressOf TaxRateSelected)
            PrepPrinterSelectedCommand = New RelayCommand(Of Object)(AddressOf PrepPrinterSelected)
            MainButtonClickedCommand = New RelayCommand(Of Object)(AddressOf MainButtonClicked)
            HeaderText = ""

            'These are hard-coded to show that nothing is selected
            SelectedTaxRateID = 1
            PriceInfoVisible = False

            ' Runs InitialSetup on a thread-pool task and blocks on its result, so settings, tax
            ' rates and printers are loaded before the constructor returns; the Boolean is not
            ' used afterwards.
            Dim result As Boolean = Task.Run(Async Function() Await InitialSetup()).Result
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

#End Region
#Region "Public Methods"
    ''' <summary>
    ''' Settings are read before the lists are built because SetTaxRates uses
    ''' _defaultMiscItemTaxRateId and SetPrepPrinters uses _sendMiscItemsToPrep1. An exception in
    ''' any step is logged and the remaining steps are skipped.
    ''' </summary>
    Public Async Function InitialSetup() As Task(Of Boolean)
        Try
            _numberPadInputLimit = CInt(Await GetNumericSetting("NumberPadInputLimit"))
            _defaultMiscItemTaxRateId = CInt(Await GetNumericSetting("DefaultMiscItemTaxRateId"))
            _sendMiscItemsToPrep1 = Await GetBooleanSetting("SendMiscItemsToPrep1")
            _useDefaultMiscItemName = Await GetBooleanSetting("UseDefaultMiscItemName")
            _defaultMiscItemName = Await GetStringSetting("DefaultMiscItemName")
            SetTaxRates()
            SetKeyboardMap()
            SetPrepPrinters()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Starts the OnScreenKeyboardViewModel with a new screen
    ''' </summary>
    ''' <param name="itemGuid">The itemguid of the selected item or modifier</param>
    ''' <param name="header">this is determined by what top level header is selected when navigating to the screen</param>
    ''' 
    ''' 
    Public Sub StartOver(keyboardType As LormeTia.Enums.eOnScreenKeyboardType, header As String, maximumLength As Integer, itemGuid As String, existingText As String, lOrderId As Integer, printReceipt As Boolean)
        ' Overwrites everything a previous use left behind: header, text, price, type, ids,
        ' selection flags and error flags.
        Try

            'These strings are hard-coded and not translatable - so translate them here
            Select Case Left(header, 17)
                ' Headers beginning with the 17 characters "ADD A MODIFIER TO" keep their suffix,
                ' e.g. "ADD A MODIFIER TO BURGER" becomes TT_ADDAMODIFIERTO followed by " BURGER".
                ' Other headers are swapped only on an exact match and otherwise pass through
                ' unchanged.
                Case "ADD A MODIFIER TO"
                    header = Replace(header, "ADD A MODIFIER TO", TT_ADDAMODIFIERTO)
                Case Else
                    Select Case header
                        Case "ENTER THE CUSTOMER NAME"
                            header = TT_ENTERTHECUSTOMERNAME
                        Case "CHANGE THE CUSTOMER NAME"
                            header = TT_CHANGETHECUSTOMERNAME
                        Case "ENTER THE ITEM NAME"
                            header = TT_ENTERTHEITEMNAME
                        Case "ENTER YOUR PASSWORD"
                            header = TT_ENTERYOURPASSWORD
                        Case "ENTER YOUR USERNAME"
                            header = TT_ENTERYOURUSERNAME
                        Case "END OF DAY NOTE"
                            header = TT_ENDOFDAYNOTE
                        Case "ENTER THE MESSAGE"
                            header = TT_ENTERTHEMESSAGE
                        Case "ENTER THE BAR TAB NAME"
                            header = TT_ENTERTHEBARTABNAME
                        Case "PAYOUT NOTE"
                            header = TT_PAYOUTNOTE
                        Case "ENTER THE WEB ORDER READY TIME"
                            header = TT_ENTERTHEWEBORDERREADYTIME
                        Case "ENTER THE WEB ORDER STATUS"
                            header = TT_ENTERTHEWEBORDERSTATUS
                        Case "ENTER THE ROOM NUMBER"
                            header = TT_ENTERTHEROOMNUMBER
                    End Select

            End Select
            HeaderText = header

            ' Saved after translation, so returning from price entry restores the translated
            ' header.
            _originalHeaderText = header
            ItemNameMaximumLength = maximumLength
            'On a brand new screen, we are adding. If we are adding a misc item that has no name, We'll add a default name
            If _useDefaultMiscItemName AndAlso (keyboardType = eOnScreenKeyboardType.AddMiscItembutton Or keyboardType = eOnScreenKeyboardType.AddTipToPayment) Then
                ' With the setting on, the default name replaces existingText for misc items and
                ' tips even when text was passed in.
                ItemName = _defaultMiscItemName
            Else
                ItemName = existingText
            End If
            If keyboardType = eOnScreenKeyboardType.AddTipToPayment Then
                PrepPrintersEnabled = False
                TaxRatesEnabled = False
            Else
                PrepPrintersEnabled = True
                TaxRatesEnabled = True
            End If

            ItemPriceText = ""
            OrderId = lOrderId
            PrintCustomerReceipt = printReceipt
            OnScreenKeyboardType = keyboardType
            'This is used to determine whether a new item is being added to the order or a modifier is being added. 
            SelectedItemGUID = itemGuid
            ' Len of Nothing is 0, so a missing GUID counts as a new item and enables only the
            ' new-item button.
            ModifierSelected = Len(itemGuid) > 0
            NewItemSelected = Not ModifierSelected
            ModifierButtonEnabled = Len(itemGuid) > 0

            NewItemButtonEnabled = Not ModifierButtonEnabled
            PriceInfoVisible = False
            ItemNameErrorVisible = False
            ItemPriceErrorVisible = False
            IsCapsLock = True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Lists the rates with any positive component plus the NewTaxRate entry. It then picks the
    ''' configured default if that rate is listed, otherwise id 1; e.g. a default of 4 absent from
    ''' the list gives 1.
    ''' </summary>
    Private Sub SetTaxRates()
        Try
            Dim oTemp As New ObservableCollection(Of Tax)
            For Each r In Dataservice.Taxes.Where(Function(z) z.Tax1Value > 0 Or z.Tax2Value > 0 Or z.Tax3Value > 0 Or z.TaxRateId = eTaxRateId.NewTaxRate)
                oTemp.Add(r)
            Next
            TaxRates = New ObservableCollection(Of Tax)(oTemp)
            oTemp = Nothing
            SelectedTaxRateID = If(Me.TaxRates.Where(Function(x) x.TaxRateId = _defaultMiscItemTaxRateId).Count > 0, _defaultMiscItemTaxRateId, 1)


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Whenever the list is assigned, it starts with the id 0 do-not-print entry, followed by each
    ''' enabled device setting in source order. Filling a local collection and assigning it once
    ''' raises a single change for PrepPrinters.
    ''' </summary>
    Sub SetPrepPrinters()

        Try
            Dim printer As New PrepPrinter
            Dim printers As New ObservableCollection(Of PrepPrinter)
            printer.PrepPrinterId = 0
            printer.PrepPrinterName = TT_DONOTPRINT
            printers.Add(printer)

            For Each r In Dataservice.PrepPrinterSettings.PrepPrinterDeviceSettings.Where(Function(x) x.IsEnabled)
                printer = New PrepPrinter
                With printer
                    .PrepPrinterId = r.Id
                    .PrepPrinterName = r.FriendlyName
                    If r.Id = 1 AndAlso _sendMiscItemsToPrep1 Then .IsSelected = True
                End With
                printers.Add(printer)
            Next
            PrepPrinters = New ObservableCollection(Of PrepPrinter)(printers)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
#End Region
#Region "Private Methods"
    ''' <summary>
    ''' "backspace" drops the last character, and "cancel" hides the keyboard without calling
    ''' ItemEntered. Any other value is appended while the text is shorter than
    ''' ItemNameMaximumLength; e.g. at 30 of 30 a key press is ignored.
    ''' </summary>
    Private Sub KeyboardButtonClicked(keyBoardButton As String)


        Try
            ItemNameErrorVisible = False
            If keyBoardButton = "backspace" Then
                ' If we're backspacing...
                ' Remove the last digit from ItemName
                If Len(ItemName) > 0 Then ItemName = Left(ItemName, Len(ItemName) - 1)
            ElseIf keyBoardButton = "cancel" Then
                ServiceReferences.MainWindowRef.KeyboardVisible = False
            Else
                ' Add the new digit at the end
                If Len(ItemName) < ItemNameMaximumLength Then ItemName = ItemName & keyBoardButton
            End If


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Private Sub TaxRateSelected(ByVal taxRateId As Integer)

        Try
            SelectedTaxRateID = taxRateId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Id 0 and the real printers exclude each other: choosing 0 clears all others and selects 0,
    ''' while choosing another id clears 0 and toggles that printer. E.g. with printer 1 on, tapping
    ''' 2 leaves 1 and 2 on, and tapping 0 then leaves only 0. An id not in the list gives Nothing,
    ''' and the resulting exception is logged.
    ''' </summary>
    Private Sub PrepPrinterSelected(ByVal prepPrinterId As Integer)
        Try
            Select Case prepPrinterId
                Case 0
                    'Deselect everything else, if you select 0 because everything else should not print to the screen
                    For Each r In PrepPrinters.Where(Function(x) x.PrepPrinterId <> 0)
                        r.IsSelected = False
                    Next
                Case Else
                    For Each r In PrepPrinters.Where(Function(x) x.PrepPrinterId = 0)
                        r.IsSelected = False
                    Next
            End Select
            Dim selectedPrinter = _PrepPrinters.Where(Function(x) x.PrepPrinterId = prepPrinterId).FirstOrDefault
            selectedPrinter.IsSelected = If(prepPrinterId = 0, True, Not selectedPrinter.IsSelected)


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
    Public Async Function KeyboardEnterClicked() As Task
        Try


            ' Whitespace-only text counts as empty; AddUnnamedTab is the one type that may be
            ' submitted empty.
            If Len(Trim(ItemName)) = 0 AndAlso OnScreenKeyboardType <> eOnScreenKeyboardType.AddUnnamedTab Then
                ItemNameErrorVisible = True
            Else
                ' Misc items and tips need a price, so Enter only switches to the number pad with
                ' a price prompt; ItemEntered runs later from button 100.
                If OnScreenKeyboardType = eOnScreenKeyboardType.AddMiscItembutton Or OnScreenKeyboardType = eOnScreenKeyboardType.AddTipToPayment Then
                    HeaderText = String.Concat(TT_ENTERTHEPRICEFOR, " ", ItemName)
                    PriceInfoVisible = True
                Else
                    Await ItemEntered()
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    Private Async Function MainButtonClicked(ByVal buttonId As String) As Task
        Try
            ' Every press first clears the price error, so it stays visible only until the next
            ' button.
            ItemPriceErrorVisible = False
            Select Case buttonId
                Case = "1", "2", "3", "4", "5", "6", "7", "8", "9", "0"
                    Dim newPriceString As String = ""
                    ' The limit is checked against the current length of ItemPriceText; once that
                    ' length reaches the limit, digits are refused and the error is shown.
                    If Len(ItemPriceText) < _numberPadInputLimit Then
                        newPriceString = _ItemPriceText & buttonId.ToString
                        ItemPriceText = CurrencyField(newPriceString, CInt(CDbl(buttonId) + 48), False)
                    Else
                        ItemPriceErrorVisible = True
                    End If
                Case = "100"
                    'Using the number pad to send misc items.
                    If IsNumeric(ItemPriceText) Then
                        Await ItemEntered()
                    Else
                        ItemPriceErrorVisible = True
                    End If
                Case = "99"
                    ItemPriceText = ""
                Case = "201"
                    ' Returns to name entry: the saved header comes back and the price pad hides,
                    ' while ItemPriceText keeps the digits typed so far.
                    HeaderText = _originalHeaderText
                    PriceInfoVisible = False
                Case = "202"
                    NewItemSelected = True
                    ModifierSelected = False
                Case = "203"
                    NewItemSelected = False
                    ModifierSelected = True
            End Select


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function
#End Region

End Class
