Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel
        Inherits BaseViewModel

        ''' <summary>
        ''' The buttons of the guest check, the function bar and the order entry pages pass their id
        ''' here (GuestCheckButtonCommand); each id opens its page or runs the work it names. An id
        ''' that is no button is the name of a guest check, whose guest then takes the new items.
        ''' </summary>
        Public Async Function GuestCheckButtonClicked(ByVal id As String) As Task
            Try
                If id Is Nothing Then Return
                Select Case id.ToUpper
                    Case "INFO"
                        HideAllPrompts()
                        OrderInfoVisible = True
                        PushPage(XamarinPageType.OrderInfoPage)
                    Case "MISC"
                        HideAllPrompts()
                        ResetMiscFields()
                        ' A misc item is a new line of its own, not a modifier of the selected one.
                        IsMiscModifier = False
                        SelectedOrderItem = New TicketDetail
                        Await SetMiscTaxRates()
                        Await SetMiscPrepPrinters()
                        MiscVisible = True
                        PushPage(XamarinPageType.MiscItemView)
                    Case "ADDMISC"
                        Await AddMiscItemMobile()
                    Case "REMOVEITEM"
                        RemoveItemClicked()
                    Case "REMOVEITEMUNDO"
                        RemoveItemUndoClicked()
                    Case "ADDNOTE"
                        ' With an ordered item selected the note is the item's, else the order's.
                        If GuestCheckList.Any(Function(g) g.OrderItems.Contains(SelectedOrderItem)) Then
                            Await AddItemNotes()
                        Else
                            WeakReferenceMessenger.Default.Send(New AddOrderNoteMessage)
                        End If
                    Case "CHANGETABLE"
                        OrderInfoVisible = False
                        Await ChangeTable()
                    Case "EDITCUSTOMER"
                        PushPage(XamarinPageType.CustomerSelectPage)
                    Case "TRANSFER"
                        Await TransferClicked()
                    Case "ADDGRATUITY"
                        HideAllPrompts()
                        GratuityVisible = True
                        GratuityNumberPadVisible = True
                        PushPage(XamarinPageType.GratuityPage)
                    Case "DISCOUNT"
                        HideAllPrompts()
                        DiscountsVisible = True
                        PushPage(XamarinPageType.DiscountsPage)
                    Case "ALLBUTTONS"
                        PushPage(XamarinPageType.ButtonsPage)
                    Case "XAMARINMENUCATEGORIES"
                        PushPage(XamarinPageType.MenuCategoriesPage)
                    Case "LOYALTY"
                        HideAllPrompts()
                        LoyaltyCardVisible = True
                        PushPage(XamarinPageType.LoyaltyCardPage)
                    Case "HOLDALL"
                        HoldAll()
                    Case "HOLDITEM", "HOLDITEMUNDO"
                        HoldItem(id.ToUpper = "HOLDITEM")
                    Case "COMPORDER"
                        HideAllPrompts()
                        CompOrderConfirmationVisible = True
                        PushPage(XamarinPageType.CompOrderConfirmationView)
                    Case "CONTINUECOMPORDER"
                        CompOrderConfirmationVisible = False
                        Await CompOrder()
                        WeakReferenceMessenger.Default.Send(New XamarinPopToRootMessage)
                    Case "RECEIPT"
                        ' The receipt button turns printing on or off (PRINT / NO RECEIPT); the
                        ' submit, split or combine then prints the customer receipt when it is on.
                        PrintReceiptButtonValue = Not PrintReceiptButtonValue

                    ' Submit
                    Case "SUBMIT", "SUBMITCONFIRM", "SETTLEORDERCONFIRMATIONSUBMITONLY"
                        SettleOrderConfirmationVisible = False
                        Await SubmitOrder()

                    ' Settle
                    Case "SETTLEORDERTABLET"
                        HideAllPrompts()
                        SettleOrderConfirmationVisible = True
                        PushPage(XamarinPageType.SettleOrderConfirmationView)
                    Case "SETTLEORDERCONFIRMATIONSUBMITANDSETTLE", "SETTLECONFIRM"
                        HideAllPrompts()
                        SettleOrderVisible = True
                        PushPage(XamarinPageType.SettleOrderPage)
                    Case "SERVERBANKTABLET"
                        HideAllPrompts()
                        SettleOrderCashBankVisible = True
                        PushPage(XamarinPageType.SettleOrderBankPage)
                    Case "CASHBANKTABLETCONFIRM", "SERVERBANKCONFIRM"
                        SettleOrderCashBankVisible = False
                        Await CashBankTransactionProcess(10)
                    Case "CASHCONFIRM"
                        Await CashBankTransactionProcess(1)
                    Case "MANUALCREDITTABLET"
                        HideAllPrompts()
                        SettleOrderManualCreditVisible = True
                        Await LoadManualCreditPresets()
                        PushPage(XamarinPageType.SettleOrderManualCreditPage)
                    Case "CREDIT", "CREDITCONFIRM"
                        ' The card screen settles what is saved, so the order is saved first.
                        Await SubmitOrder(False, False, True, False)
                        Await ServiceReferences.CreditCardsRef.LoadOrder(LastOrderIdSubmitted, CurrentUser.UserId, CurrentUser.CashDrawerAssignment,
                                                                         False, 0, False, False, False, False)
                        PushPage(XamarinPageType.CreditCardsPage)

                    ' Split
                    Case "SPLIT"
                        Await SubmitOrder(False, False, True, False)
                        WeakReferenceMessenger.Default.Send(New XamarinSplitMethodsMessage With {.OrderId = LastOrderIdSubmitted})
                    Case "SPLITEVEN"
                        HideAllPrompts()
                        SplitEvenOrderCount = 2
                        SplitEvenVisible = True
                        PushPage(XamarinPageType.SplitEvenPage)
                    Case "SPLITEVENPLUS"
                        SplitEvenOrderCount += 1
                    Case "SPLITEVENMINUS"
                        If SplitEvenOrderCount > 2 Then SplitEvenOrderCount -= 1
                    Case "SPLITEVENSUBMIT", "SPLITEVENSUBMITCONFIRM"
                        SplitEvenVisible = False
                        Await SplitEven()
                    Case "SPLITBYGUEST"
                        HideAllPrompts()
                        SplitByGuestVisible = True
                        PushPage(XamarinPageType.SplitByGuestPage)
                    Case "SPLITBYGUESTCANCEL"
                        SplitByGuestVisible = False
                        WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage)
                    Case "SPLITBYITEM"
                        ShowSplitByItem()

                    ' Modifiers and quantity
                    Case "MODIFIERSHIDE"
                        ModifierScreenHide()
                    Case "MODIFIERSUP"
                        ModifierScreenUpXamarin()
                    Case "MODIFIERSUPTABLET"
                        ModifierScreenUpXamarin(True)
                    Case "QUANTITYSHOWMODIFIERS"
                        ShowSelectedItemModifiers()
                    Case "NEXTGUEST"
                        ' New items go to the next guest, after the last one back to guest 1.
                        With CurrentOrderInfo
                            .CurrentGuestId = If(.CurrentGuestId.GetValueOrDefault >= .Guests.GetValueOrDefault, 1, .CurrentGuestId.GetValueOrDefault + 1)
                        End With
                        SetCurrentGuestsText()

                    ' Retail and removed items
                    Case "RETAILBACKTOMENU"
                        RetailVisible = False
                        WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage)
                    Case "RETAILOUTOFSTOCKADDANYWAY"
                        VerifyRetailInventoryVisible = False
                        If lastRegularMenuItemSelected.IsSKU Then
                            Await AddSku(lastRegularMenuItemSelected.SKU, True)
                        Else
                            Await AddRegularMenuItemAsync(lastRegularMenuItemSelected.ItemId, True)
                        End If
                        WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage)
                    Case "RETURNTOINVENTORYYES"
                        Await ReturnItemsToInventory()
                        ReturnToInventoryVisible = False
                        WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage)
                    Case "RETURNTOINVENTORYNO"
                        ReturnToInventoryVisible = False
                        WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage)

                    ' Discounts: the number pad then takes a fixed amount (0) or a percentage (1).
                    Case "DISCOUNTONETIMEFIXED"
                        DiscountOneTimeMethod = 0
                    Case "DISCOUNTONETIMEPERCENTAGE"
                        DiscountOneTimeMethod = 1

                    ' Closing pages
                    Case "TRANSFERCANCEL"
                        TransferVisible = False
                        WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage)
                    Case "NEWBARTABCANCEL"
                        NewBarTabVisible = False
                        WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage)
                    Case "POPASYNC1"
                        WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage)
                    Case "POPASYNC2"
                        WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage)
                        WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage)

                    ' Cancel
                    Case "CLEARORDERANDREMAIN"
                        Await StartOver()
                    Case "CLEARORDERANDRETURNTOMAIN"
                        XamarinCancelConfirmationClicked()

                    Case Else
                        ' On the gratuity page a number is the rate of a fixed gratuity button.
                        If GratuityVisible AndAlso IsNumeric(id) Then
                            FixedGratuityButtonClicked(CDbl(id))
                            Return
                        End If
                        Dim guestCheck = GuestCheckList.FirstOrDefault(Function(x) x.GuestName = id)
                        If guestCheck IsNot Nothing Then
                            CurrentOrderInfo.CurrentGuestId = guestCheck.GuestID
                            SetCurrentGuestsText()
                        End If
                End Select
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, NameOf(GuestCheckButtonClicked))
            End Try
        End Function

        ''' <summary>
        ''' Adds a bar menu item to the current guest's check at its price, or at the price of its
        ''' active price rule, selects it so the bar modifiers pressed next go onto it, and works out
        ''' the totals again.
        ''' </summary>
        Private Async Function AddBarMenuItem(barItemId As Integer) As Task
            Try
                Dim barItem = barMenuItems?.FirstOrDefault(Function(x) x.BarItemId = barItemId)
                If barItem Is Nothing Then Return
                Dim price As Double = barItem.Price.GetValueOrDefault
                Dim priceRuleId As Integer = Await GetBarItemActivePriceRuleId(barItem)
                If priceRuleId > 0 Then
                    Dim rulePrice = GetBarItemPriceFromPriceRule(barItem, priceRuleId, False)
                    If rulePrice.BooleanValue Then price = rulePrice.DoubleValue
                End If
                Dim orderItem As New TicketDetail With {.ItemNameLength = itemNameLength, .AppThemeDark = Dataservice.AppTheme.AppThemeDark.ToString,
                    .Qty = 1, .UserId = CurrentUser.UserId, .ItemStatusID = eItemStatusID.NewItem, .ItemId = barItem.BarItemId, .ItemType = eItemTypeId.BarItem,
                    .ItemName = barItem.ItemName, .PriceEach = price, .PriceTotal = price, .OriginalPrice = price,
                    .MenuCategoryId = barItem.MenuCategoryId, .TakeoutNonTaxable = barItem.IsTakeOutNonTaxable,
                    .ExcludeFromDiscounts = barItem.ExcludeFromDiscounts, .HoldTime = Now, .InventoryAdjust = 1,
                    .Modifiers = New System.Collections.ObjectModel.ObservableCollection(Of TicketDetail),
                    .OrderItemGuid = Guid.NewGuid.ToString}
                Dim guestCheck = GuestCheckList.FirstOrDefault(Function(x) x.GuestID = CurrentOrderInfo.CurrentGuestId)
                If guestCheck Is Nothing Then
                    guestCheck = New GuestCheck With {.GuestID = CurrentOrderInfo.CurrentGuestId.GetValueOrDefault}
                    GuestCheckList.Add(guestCheck)
                End If
                guestCheck.OrderItems.Add(orderItem)
                SelectedOrderItem = orderItem
                PoleDisplayOutput(orderItem.ItemName, FormatCurrency(orderItem.PriceEach), False)
                GetTotals(CurrentOrderInfo, GuestCheckList)
                SetGuestCheckSelectedItemIndex()
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, NameOf(AddBarMenuItem))
            End Try
        End Function

        Private Sub PushPage(pageType As XamarinPageType)
            WeakReferenceMessenger.Default.Send(New XamarinPushMessage With {.PageType = pageType})
        End Sub

        ''' <summary>
        ''' Settles the whole balance in cash, to the drawer or to the server's bank: the order is
        ''' saved first, then the payment is recorded on it, like a manual card payment.
        ''' </summary>
        Private Async Function CashBankTransactionProcess(transactionTypeId As Integer) As Task
            Try
                Await SubmitOrder(False, False, True, False)
                Dim orderTicket As Ticket = Await HttpClient.LoadOrderToSettle(LastOrderIdSubmitted, VatTax)
                Dim amount As Double = orderTicket.BalanceDue.GetValueOrDefault
                ' Transaction type 1 is cash (the drawer), 10 the cash bank (the server keeps it).
                Dim status = Await HttpClient.SaveTransaction(transactionTypeId, amount, amount, 0, 0.0, orderTicket, CurrentUser.CashDrawerAssignment,
                                                              AutoSettleFractionalBalance, AutoSettleOrdersWithNoTransactions, 0, 0.0, 0.0)
                If status.IsSettled Then PosExtensions.Utilities.MiscUtilities.ExternalTriggerCustomerReceipt(LastOrderIdSubmitted)
                PoleDisplayOutput(TT_CASHBANK, FormatCurrency(amount), False)
                WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.Text = $"{TT_SETTLEORDER} {TT_STATUS}: OK", .TextColor = "white", .BackgroundColor = "darkgreen"})
                WeakReferenceMessenger.Default.Send(New XamarinPopToRootMessage)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, NameOf(CashBankTransactionProcess))
            End Try
        End Function


        Private _AutomaticDiscountsApplied As Boolean

        ''' <summary>
        ''' True once the automatic discounts (happy hour, total dollar ...) stand on the order, so
        ''' they are put on once only.
        ''' </summary>
        Public Property AutomaticDiscountsApplied As Boolean
            Get
                Return _AutomaticDiscountsApplied
            End Get
            Set(value As Boolean)
                If _AutomaticDiscountsApplied = value Then Return
                _AutomaticDiscountsApplied = value
                OnPropertyChanged(NameOf(AutomaticDiscountsApplied))
            End Set
        End Property

        ''' <summary>
        ''' Disables the submit, cash, credit and settle buttons while a submit runs (False) and
        ''' enables them again (True).
        ''' </summary>
        Public WriteOnly Property EnableSubmitButtonRelay As Boolean
            Set(value As Boolean)
                If value Then EnableSubmitButtons() Else DisableSubmitButtons()
            End Set
        End Property

        ''' <summary>
        ''' Puts the automatic discounts on an order that has none yet and works out its totals, then
        ''' runs the submit button that was pressed.
        ''' </summary>
        Private Async Function ApplyDiscount(id As String) As Task
            Try
                If Not AutomaticDiscountsApplied Then
                    Await LoadAutomaticDiscounts(False)
                    GetTotals(CurrentOrderInfo, GuestCheckList)
                End If
                Await GuestCheckButtonClicked(id)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, NameOf(ApplyDiscount))
            End Try
        End Function

    End Class
End Namespace
