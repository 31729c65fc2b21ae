' Exposes the order-entry screen's commands as bindable properties and creates every one of them
' in a single pass through InitializeCommands. Each property setter stores the new command in its
' backing field and raises PropertyChanged only when a different instance arrives, so a view that
' binds before initialization still picks up the commands once they are assigned. The commands are
' mostly CommunityToolkit RelayCommand and AsyncRelayCommand instances, plus one Xamarin.Forms
' Command. Most of them forward their binding parameter to a handler method, sometimes after
' converting it with CInt or CStr. Any exception raised while the commands are being built is
' logged and swallowed, and the remaining assignments in that call are skipped.
Imports System.Windows.Input
Imports LormeTia.GeneralEntities
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.Messaging.Messages
Imports SettingsHelpers
Imports Xamarin.Forms

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

#Region "Commands"

    ''' <summary>
    ''' Typed as a Xamarin.Forms Command over the Syncfusion popup, so its handler receives the
    ''' popup instance passed as the binding parameter.
    ''' </summary>
    Public Property SubmitConfirmationCommand As Command(Of Syncfusion.XForms.PopupLayout.SfPopupLayout)
        Get
            Return _SubmitConfirmationCommand
        End Get
        Set(ByVal Value As Command(Of Syncfusion.XForms.PopupLayout.SfPopupLayout))
            ' Object.Equals compares the command objects, so assigning the instance already held
            ' raises no notification, while assigning a new instance always does; the other
            ' command properties here use the same pattern.
            If Object.Equals(_SubmitConfirmationCommand, Value) Then Return
            _SubmitConfirmationCommand = Value
            OnPropertyChanged(NameOf(SubmitConfirmationCommand))
        End Set
    End Property

    ''' <summary>
    ''' Holds a parameterless RelayCommand that reuses the submit handler with a fixed argument, so
    ''' the popup's OK button follows the same path as the submit button.
    ''' </summary>
    Public Property SubmitConfirmationOKCommand As ICommand
        Get
            Return _SubmitConfirmationOKCommand
        End Get
        Set(ByVal Value As ICommand)
            If Object.Equals(_SubmitConfirmationOKCommand, Value) Then Return
            _SubmitConfirmationOKCommand = Value
            OnPropertyChanged(NameOf(SubmitConfirmationOKCommand))
        End Set
    End Property

    ''' <summary>
    ''' Typed as IAsyncRelayCommand rather than ICommand, so bound code can also read the command's
    ''' IsRunning and ExecutionTask while a submit is in progress.
    ''' </summary>
    Public Property SubmitButtonCommand As IAsyncRelayCommand
        Get
            Return _SubmitButtonCommand
        End Get
        Set(ByVal Value As IAsyncRelayCommand)
            If Object.Equals(_SubmitButtonCommand, Value) Then Return
            _SubmitButtonCommand = Value
            OnPropertyChanged(NameOf(SubmitButtonCommand))
        End Set
    End Property


    ''' <summary>
    ''' Holds a RelayCommand that passes its binding parameter unchanged to ManualCreditTransaction.
    ''' </summary>
    Public Property ManualCreditTransactionProcessCommand As ICommand
        Get
            Return _ManualCreditTransactionProcessCommand
        End Get
        Set(ByVal Value As ICommand)
            If Object.Equals(_ManualCreditTransactionProcessCommand, Value) Then Return
            _ManualCreditTransactionProcessCommand = Value
            OnPropertyChanged(NameOf(ManualCreditTransactionProcessCommand))
        End Set
    End Property

    ''' <summary>
    ''' Holds a RelayCommand that passes its binding parameter unchanged to SetManualCreditCardType.
    ''' </summary>
    Public Property ManualCreditCardTypeCommand As ICommand
        Get
            Return _ManualCreditCardTypeCommand
        End Get
        Set(ByVal Value As ICommand)
            If Object.Equals(_ManualCreditCardTypeCommand, Value) Then Return
            _ManualCreditCardTypeCommand = Value
            OnPropertyChanged(NameOf(ManualCreditCardTypeCommand))
        End Set
    End Property


    ''' <summary>
    ''' Builds a fresh instance of every command, so calling this method again replaces all of them.
    ''' Because each new instance differs from the old one, the setters above raise PropertyChanged
    ''' again on a second call.
    ''' </summary>
    Private Sub InitializeCommands()
        Try

            ' The string parameter goes both to SubmitButtonClicked and to
            ' SubmitButtonCommandCanExecute, so whether the button is enabled can depend on the
            ' value the view binds as the parameter.
            SubmitButtonCommand = New AsyncRelayCommand(Of String)(AddressOf SubmitButtonClicked, AddressOf SubmitButtonCommandCanExecute)

            ' This RelayCommand has no CanExecute predicate, so SubmitButtonCommandCanExecute is
            ' not consulted on this path. The Task returned by SubmitButtonClicked is not tracked
            ' by the command.
            SubmitConfirmationOKCommand = New RelayCommand(Sub() SubmitButtonClicked("SUBMIT"))

            ' The two-argument lambda selects the AsyncRelayCommand overload that also receives a
            ' CancellationToken (r), which goes unused here. CInt converts the parameter, so "12"
            ' becomes 12, Nothing becomes 0, and a non-numeric string throws when the command
            ' executes, not here.
            XamarinCustomerSelectedCommand = New AsyncRelayCommand(Of Object)(Function(x, r) XamarinCustomerSelected(CInt(x)))

            ' Cancelling only broadcasts XamarinHideOrderEntryMessage through the default
            ' WeakReferenceMessenger. Whatever recipients are registered for that message type do
            ' the hiding, and the messenger does not keep those recipients alive.
            XamarinCancelConfirmationCommand = New RelayCommand(Sub() WeakReferenceMessenger.Default.Send(New XamarinHideOrderEntryMessage))
            ' Hands the bound popup to DisplayAlert. This is the only command in the method built
            ' from the Xamarin.Forms Command type.
            SubmitConfirmationCommand = New Command(Of Syncfusion.XForms.PopupLayout.SfPopupLayout)(Sub(PopupContent)
                                                                                                        DisplayAlert(PopupContent)
                                                                                                    End Sub)

            ' The handler receives the popup as its parameter, while the parameterless cancel
            ' above only sends a message.
            XamarinCancelCommand = New RelayCommand(Of Syncfusion.XForms.PopupLayout.SfPopupLayout)(AddressOf XamarinCancelClicked)

            ChangeGuestNameCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                     ChangeGuestName(x)
                                                                 End Sub)

            ' These two cancel commands only clear a visibility flag, which hides the QR scanner
            ' or the number pad through its bindings.
            RewardsQRCodeScanCancelCommand = New RelayCommand(Sub() RewardsQRCodeScanVisible = False)
            RewardsCardNumberPadCancelCommand = New RelayCommand(Sub() RewardsCardNumberPadVisible = False)

            CombineSplitCancelCommand = New RelayCommand(Sub() CancelButtonClicked())

            ManualCreditTransactionProcessCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                                    ManualCreditTransaction(x)
                                                                                End Sub)

            ManualCreditCardTypeCommand = New RelayCommand(Of Object)(Sub(x)
                                                                          SetManualCreditCardType(x)
                                                                      End Sub)

            ' The command parameter is not used; the handler always receives the current order's
            ' CustomerName as its starting value.
            UpdateCustomerNameCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                        UpdateCustomerNamePrompt(CurrentOrderInfo.CustomerName)
                                                                    End Sub)

            ' The command is enabled according to ChangeQuantityModifiersEnabled. A toolkit
            ' RelayCommand re-reads that flag only when NotifyCanExecuteChanged is raised on it,
            ' not when the property changes.
            ShowModifiersCommand = New RelayCommand(Async Sub()
                                                        ShowSelectedItemModifiers()
                                                    End Sub, Function() As Boolean
                                                                  Return ChangeQuantityModifiersEnabled
                                                              End Function)

            RecallButtonCommand = New RelayCommand(Sub() RecallButtonClicked())
            ' Passes the string parameter directly to SetTabletSettleButton through a method
            ' delegate, without a wrapping lambda.
            TabletSettleButtonVisibleCommand = New RelayCommand(Of String)(AddressOf SetTabletSettleButton)

            RewardsLookupMethodCommand = New RelayCommand(Of String)(AddressOf RewardsLookupMethod)

            ' The lambda takes no parameter, so VB's relaxed delegate conversion discards the
            ' string the view binds, and SplitByGuest runs the same way whatever value is passed.
            SplitByGuestConfirmCommand = New RelayCommand(Of String)(Sub()
                                                                         SplitByGuest()
                                                                     End Sub)

            ' Binds the handler directly by AddressOf, so the Object parameter reaches
            ' MiscTaxRateClicked unchanged; the prep-printer command below follows the same
            ' pattern.
            MiscTaxRateCommand = New RelayCommand(Of Object)(AddressOf MiscTaxRateClicked)

            MiscPrepPrinterCommand = New RelayCommand(Of Object)(AddressOf MiscPrepPrinterClicked)

            ' Because the lambda is an Async Sub, Execute returns at the first incomplete await
            ' inside ScaleButtonClicked, and the RelayCommand does not track the remaining work.
            ' The same holds for every other Async Sub lambda in this method.
            ScaleButtonCommand = New RelayCommand(Of String)(Async Sub(x)
                                                                 Await ScaleButtonClicked(x)
                                                             End Sub)

            ' As with the split-by-guest command, the string parameter is discarded and
            ' TimeBasedClockUpdateTime runs with no input.
            TimeBasedClockUpdateTimeCommand = New RelayCommand(Of String)(Sub()
                                                                              TimeBasedClockUpdateTime()
                                                                          End Sub)

            ModifierGroupSelectedCommand = New RelayCommand(Of Object)(AddressOf ModifierGroupSelected)

            ' CInt rounds numeric values to the nearest even integer, so 2.5 becomes 2 and 3.5
            ' becomes 4; numeric strings such as "7" become 7. The search, combine-order and
            ' removed-item commands below convert their parameters the same way.
            RefundReasonCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                  Await RefundReasonClicked(CInt(x))
                                                              End Sub)

            SearchResultSelectedCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                          Await SearchResultSelected(CInt(x))
                                                                      End Sub)

            TabletStartWithWindowsCommand = New RelayCommand(Of Object)(Sub(x)
                                                                            SaveTabletStartWithWindows(x)
                                                                        End Sub)

            TabletReceiptPrinterChangeCommand = New RelayCommand(Of Object)(Sub(x)
                                                                                TabletReceiptPrinterChange(x)
                                                                            End Sub)

            GratuityNumberPadButtonCommand = New RelayCommand(Of Object)(Sub(x)
                                                                             GratuityNumberPadButtonClicked(x)
                                                                         End Sub)

            ' The Object parameter is forwarded unconverted, so ItemChangeOrderTypeRequest
            ' receives whatever value the view binds.
            ChangeOrderTypeCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                     ItemChangeOrderTypeRequest(x)
                                                                 End Sub)

            BarRecipeSelectedCommand = New RelayCommand(Of Object)(AddressOf BarRecipeSelected)

            BarRecipeCategorySelectedCommand = New RelayCommand(Of Object)(AddressOf BarRecipeCategorySelected)

            LoyaltyCardNumberPadButtonCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                                Await LoyaltyCardNumberPadButtonClicked(x)
                                                                            End Sub)

            RewardsNumberPadButtonCommand = New RelayCommand(Of Object)(Sub(x)
                                                                            RewardsNumberPadButtonClicked(x)
                                                                        End Sub)

            ' Nothing converts to 0 under CInt, so an unset parameter reaches
            ' CombineOrderButtonClicked as order number 0 instead of failing.
            CombineOrderButtonCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                        Await CombineOrderButtonClicked(CInt(x))
                                                                    End Sub)

            GuestCountChangeMobileCommand = New RelayCommand(Of String)(Sub(x)
                                                                            GuestCountChangeMobile(x)
                                                                        End Sub)

            GuestCountChangeNumberPadButtonCommand = New RelayCommand(Of Object)(Sub(x)
                                                                                     GuestCountChangeNumberPadButtonClicked(x)
                                                                                 End Sub)

            BarPrepCommand = New RelayCommand(Of Object)(AddressOf AddBarPrep)

            BarModifiersCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                  BarModifierButtonClicked(x)
                                                              End Sub)

            TransferServerCommand = New RelayCommand(Of Object)(AddressOf TransferServerButtonClicked)

            ModifierLevelCommand = New RelayCommand(Of Object)(AddressOf ModifierLevelButtonClicked)


            ' The handler always receives False as its second argument here, so every add made
            ' through this command uses the same setting.
            DiscountAddCommand = New RelayCommand(Of Object)(Sub(x)
                                                                 DiscountAddButtonClicked(x, False)
                                                             End Sub)

            DiscountRemoveCommand = New RelayCommand(Of Object)(Sub(x)
                                                                    DiscountRemoveButtonClicked(x)
                                                                End Sub)

            DiscountNumberPadButtonCommand = New RelayCommand(Of String)(Async Sub(x)
                                                                             Await DiscountNumberPadButtonClicked(x)
                                                                         End Sub)

            ' The pressed key arrives as a string and is forwarded as is; the handler is awaited
            ' inside the Async Sub, as with the discount number pad above.
            PriceChangeNumberPadButtonCommand = New RelayCommand(Of String)(Async Sub(x)
                                                                                Await PriceChangeNumberPadButtonClicked(x)
                                                                            End Sub)

            RetailSearchFilterButtonCommand = New RelayCommand(Of String)(Sub(x)
                                                                              RetailSearchFilterButtonClicked(x)
                                                                          End Sub)

            RemovedItemReasonCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                       Await RemovedItemReasonClicked(CInt(x))
                                                                   End Sub)

            ' Quantity buttons pass their value as a string, and any parsing of that value happens
            ' inside ItemQtyClicked.
            ItemQtyCommand = New RelayCommand(Of String)(Async Sub(x)
                                                             Await ItemQtyClicked(x)
                                                         End Sub)

            GuestCheckButtonCommand = New RelayCommand(Of String)(Async Sub(x)
                                                                      Await GuestCheckButtonClicked(x)
                                                                  End Sub)

            RegularMenuItemsCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                      Await RegularItemClicked(x)
                                                                  End Sub)

            BarMenuItemsCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                  Await BarItemClicked(x)
                                                              End Sub)

            MenuCategoriesCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                    MenuCategorySelected(x)
                                                                End Sub)

            ModifierButtonCommandNew = New RelayCommand(Of Object)(Async Sub(x)
                                                                       AddRegularMenuModifier(x)
                                                                   End Sub)

            SetTabletIdCommand = New RelayCommand(Of Object)(Sub(x)
                                                                 SetTabletId(x)
                                                             End Sub)

            ' CStr turns the bound value into text before the call, so an integer parameter 5
            ' arrives as "5".
            LineItemDiscountCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                      Await LineItemDiscountClicked(CStr(x))
                                                                  End Sub)

            ' The twenty SplitByItem commands cover every ordered pair of distinct numbers from 1
            ' to 5 named in them, with no same-number pairs such as 1To1. Each one forwards its
            ' Object parameter unchanged to the handler of the same name.
            SplitByItem1To2Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_1_To_2_Clicked(x)
                                                                 End Sub)

            SplitByItem1To3Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_1_To_3_Clicked(x)
                                                                 End Sub)

            SplitByItem1To4Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_1_To_4_Clicked(x)
                                                                 End Sub)

            SplitByItem1To5Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_1_To_5_Clicked(x)
                                                                 End Sub)

            SplitByItem2To1Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_2_To_1_Clicked(x)
                                                                 End Sub)

            SplitByItem2To3Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_2_To_3_Clicked(x)
                                                                 End Sub)

            SplitByItem2To4Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_2_To_4_Clicked(x)
                                                                 End Sub)

            SplitByItem2To5Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_2_To_5_Clicked(x)
                                                                 End Sub)

            SplitByItem3To1Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_3_To_1_Clicked(x)
                                                                 End Sub)

            SplitByItem3To2Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_3_To_2_Clicked(x)
                                                                 End Sub)

            SplitByItem3To4Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_3_To_4_Clicked(x)
                                                                 End Sub)

            SplitByItem3To5Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_3_To_5_Clicked(x)
                                                                 End Sub)

            SplitByItem4To1Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_4_To_1_Clicked(x)
                                                                 End Sub)

            SplitByItem4To2Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_4_To_2_Clicked(x)
                                                                 End Sub)

            SplitByItem4To3Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_4_To_3_Clicked(x)
                                                                 End Sub)

            SplitByItem4To5Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_4_To_5_Clicked(x)
                                                                 End Sub)

            SplitByItem5To1Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_5_To_1_Clicked(x)
                                                                 End Sub)

            SplitByItem5To2Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_5_To_2_Clicked(x)
                                                                 End Sub)

            SplitByItem5To3Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_5_To_3_Clicked(x)
                                                                 End Sub)

            SplitByItem5To4Command = New RelayCommand(Of Object)(Sub(x)
                                                                     SplitByItem_5_To_4_Clicked(x)
                                                                 End Sub)

            ' The EditButton commands each forward their parameter unchanged to the matching edit
            ' handler, one command for each kind of button named.
            EditButtonMenuCategoryCommand = New RelayCommand(Of Object)(Sub(a)
                                                                            EditButtonMenuCategoryButtonClicked(a)
                                                                        End Sub)

            EditButtonBarItemCommand = New RelayCommand(Of Object)(Sub(a)
                                                                       EditButtonBarItemButtonClicked(a)
                                                                   End Sub)

            EditButtonBarModifierCommand = New RelayCommand(Of Object)(Sub(a)
                                                                           EditButtonBarModifierButtonClicked(a)
                                                                       End Sub)

            EditButtonBarModifierLevelCommand = New RelayCommand(Of Object)(Sub(a)
                                                                                EditButtonBarModifierLevelButtonClicked(a)
                                                                            End Sub)

            EditButtonRegularItemCommand = New RelayCommand(Of Object)(Sub(a)
                                                                           EditButtonRegularItemButtonClicked(a)
                                                                       End Sub)

            EditButtonRegularModifierCommand = New RelayCommand(Of Object)(Sub(a)
                                                                               EditButtonRegularModifierButtonClicked(a)
                                                                           End Sub)

            EditButtonRegularModifierLevelCommand = New RelayCommand(Of Object)(Sub(a)
                                                                                    EditButtonRegularModifierLevelButtonClicked(a)
                                                                                End Sub)


            ' This is the last assignment, so an exception anywhere above leaves this command
            ' unassigned as well.
            EditButtonRegularModifierGroupCommand = New RelayCommand(Of Object)(Sub(a)
                                                                                    EditButtonRegularModifierGroupButtonClicked(a)
                                                                                End Sub)

        Catch ex As Exception
            ' Only failures while constructing the commands reach this handler. Exceptions thrown
            ' later, when a command executes, are not caught here, because the handlers run after
            ' this method has returned.
            ErrorLog.WriteErrorLog(ex, "InitializeCommands", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.Commands.vb", 183)
        End Try
    End Sub

#End Region

End Class
End Namespace
