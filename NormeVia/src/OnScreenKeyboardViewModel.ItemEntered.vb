' Turns the confirmed keyboard text into an action chosen by the current keyboard type.
' ItemEntered is reached from KeyboardEnterClicked for most types. For misc items and tips it is
' reached instead from the number pad submit in MainButtonClicked, once a price has been typed. It
' filters the text, then does one of three things: calls another view model through
' ServiceReferences or the Ioc container, runs SQL through Dataservice, or broadcasts a message on
' WeakReferenceMessenger. It then hides the keyboard. PrepPrinterString and PrepPrinterIsSelected
' turn the PrepPrinters selection into the flag string sent with misc items.
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.SmsEditor
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions.WordFilters
Imports SettingsHelpers
Partial Public Class OnScreenKeyboardViewModel

    ''' <summary>
    ''' Reads ItemName, ItemPriceText, OrderId, SelectedTaxRateID, SelectedItemGUID and PrepPrinters
    ''' as StartOver and the button handlers left them. Any exception is logged and swallowed, and
    ''' because hiding the keyboard is the last step, an exception before it leaves the keyboard
    ''' open.
    ''' </summary>
    Private Async Function ItemEntered() As Task
        Try
            ' Password text is passed on exactly as typed. Every other type goes through the word
            ' filter and has its apostrophes turned into backticks, so the name cannot end the
            ' quoted CustomerName literal in the bar-tab SQL below.
            If OnScreenKeyboardType <> eOnScreenKeyboardType.LoginPassword Then
                ItemName = ApplyWordFilter(ItemName, Dataservice.WordFilters).Replace("'", "`")
            End If
            ' Empty or non-numeric price text becomes 0, e.g. "" gives 0 and "12.5" gives 12.5;
            ' only the misc-item and tip cases use the price.
            Dim price As Double = If(IsNumeric(ItemPriceText), CDbl(ItemPriceText), 0)
            Select Case OnScreenKeyboardType
                Case eOnScreenKeyboardType.BlockCustomer
                    Await ServiceReferences.CustomerInfoRef().BlockCustomer(ItemName)
                Case eOnScreenKeyboardType.AddMiscItembutton
                    ' A misc item is sent with an empty final argument, while a tip passes
                    ' SelectedItemGUID there; both carry the printer flags from PrepPrinterString.
                    Await ServiceReferences.OrderEntryRef().AddMiscItem(ItemName, price, SelectedTaxRateID, PrepPrinterString(), String.Empty)
                Case eOnScreenKeyboardType.AddTipToPayment
                    Await ServiceReferences.OrderEntryRef().AddMiscItem(ItemName, price, SelectedTaxRateID, PrepPrinterString(), SelectedItemGUID)
                Case eOnScreenKeyboardType.LoginUsername
                    ServiceReferences.LoginRef().UsernameText = ItemName
                Case eOnScreenKeyboardType.LoginPassword
                    ServiceReferences.LoginRef().PasswordText = ItemName
                    ' The password is both stored on the login view model and broadcast, so every
                    ' registered recipient of SetLoginPasswordMessage also gets it.
                    WeakReferenceMessenger.Default.Send(New SetLoginPasswordMessage With {.Password = ItemName})
                Case eOnScreenKeyboardType.EndOfDayNotes
                    ServiceReferences.ManagerRef().EndOfDayInfo.EndOfDayNotes = ItemName
                    ' End-of-day notes are saved at once, unlike payout notes, which are only
                    ' stored on PayoutInfo.
                    ServiceReferences.ManagerRef().SaveNotes()
                Case eOnScreenKeyboardType.PayoutNotes
                    ServiceReferences.PayoutRef().PayoutInfo.Notes = ItemName
                Case eOnScreenKeyboardType.WebOrderStatus
                    ' The typed status replaces any list choice: the selected id is reset to 0 and
                    ' the free text is stored.
                    ServiceReferences.WebOrderStatusRef().SelectedWebOrderStatusId = 0
                    ServiceReferences.WebOrderStatusRef().SelectedWebOrderStatusText = ItemName
                Case eOnScreenKeyboardType.WebOrderReadyTime
                    ServiceReferences.WebOrderStatusRef().SelectedWebOrderReadyTimeId = 0
                    ServiceReferences.WebOrderStatusRef().SelectedWebOrderReadyTimeText = ItemName
                Case eOnScreenKeyboardType.CustomerNamePrompt
                    ServiceReferences.OrderEntryRef().UpdateCustomerNamePrompt(ItemName)
                Case eOnScreenKeyboardType.BarTabName
                    ' The bar tab row and its ticket both get the trimmed name for TicketId =
                    ' OrderId; this type then refreshes the bar-tabs list, which ChangeBarTabName
                    ' does not do.
                    Dim sql As String = "Update BarTabs Set CustomerName = '" & Trim(ItemName) & "' Where TicketId = " & OrderId
                    Await Dataservice.SqlExecute(sql)
                    sql = "Update Tickets Set CustomerName = '" & Trim(ItemName) & "' Where TicketId = " & OrderId
                    Await Dataservice.SqlExecute(sql)
                    Await ServiceReferences.OrdersListRef().BarTabsFilterClicked()
                Case eOnScreenKeyboardType.ChangeBarTabName
                    Dim tabSql As String = "Update BarTabs Set CustomerName = '" & Trim(ItemName) & "' Where TicketId = " & OrderId
                    Await Dataservice.SqlExecute(tabSql)
                    tabSql = "Update Tickets Set CustomerName = '" & Trim(ItemName) & "' Where TicketId = " & OrderId
                    Await Dataservice.SqlExecute(tabSql)
                Case eOnScreenKeyboardType.EmployeeMessageSubject
                    ServiceReferences.EmployeeMessagesRef().SetMessageSubject(ItemName)
                Case eOnScreenKeyboardType.EmployeeMessageBody
                    ServiceReferences.EmployeeMessagesRef().SetMessageBody(ItemName)
                Case eOnScreenKeyboardType.AgeVerificationDescription
                    ServiceReferences.OrderEntryRef().CurrentOrderInfo.AgeVerificationLog.Description = ItemName
                Case eOnScreenKeyboardType.AddUnnamedTab
                    ServiceReferences.OrderEntryRef().CurrentOrderInfo.Notes = ItemName
                Case eOnScreenKeyboardType.VoidGiftCardTransaction
                    Await ServiceReferences.GiftCardsRef().VoidCloudTransaction(OrderId, ItemName)
                Case eOnScreenKeyboardType.CustomerAccountsFilter
                    ServiceReferences.SettleScreenRef().CustomerAccountsFilterText = ItemName
                Case eOnScreenKeyboardType.UberEatsDenyOrderReason
                    ' Cases resolved through the Ioc container hide the keyboard via
                    ' MainWindowViewModel here, ahead of the common hide after the Select.
                    Ioc.Default.GetRequiredService(Of UberEatsViewModel)().UberEatsDenyOrderReason = ItemName
                    Ioc.Default.GetRequiredService(Of MainWindowViewModel)().KeyboardVisible = False
                Case eOnScreenKeyboardType.UberEatsAdjustPriceReason
                    Ioc.Default.GetRequiredService(Of UberEatsViewModel)().UberEatsAdjustPriceReason = ItemName
                    Ioc.Default.GetRequiredService(Of MainWindowViewModel)().KeyboardVisible = False
                Case eOnScreenKeyboardType.OrderItemGuestName
                    ServiceReferences.OrderEntryRef().AddOrderItemGuestName(ItemName)
                Case eOnScreenKeyboardType.GuestName
                    ' OrderId carries the guest id for this type, as passed to StartOver in
                    ' lOrderId.
                    WeakReferenceMessenger.Default.Send(New UpdateGuestNameMessage With {.GuestId = OrderId, .GuestName = ItemName})
                Case eOnScreenKeyboardType.OrderItemNote
                    ServiceReferences.OrderEntryRef().AddOrderItemNote(ItemName)
                Case eOnScreenKeyboardType.CreditManualAuthCode
                    ServiceReferences.SettleScreenRef().CreditManualAuthCodeText = ItemName
                Case eOnScreenKeyboardType.ReservationName, eOnScreenKeyboardType.ReservationPhone, eOnScreenKeyboardType.ReservationEmail, eOnScreenKeyboardType.ReservationPartySize, eOnScreenKeyboardType.ReservationNotes, eOnScreenKeyboardType.ReservationTable
                    ' One message serves every reservation field; the keyboard type travels with
                    ' it so the receiver can tell which field Value belongs to.
                    WeakReferenceMessenger.Default.Send(New UpdateReservationMessage With {.OnScreenKeyboardType = OnScreenKeyboardType, .Value = ItemName})
                Case eOnScreenKeyboardType.RewardsCardLookup
                    ' The three rewards lookups send the same message type and differ only in
                    ' SearchType.
                    WeakReferenceMessenger.Default.Send(New RewardsCardLookupMessage With {.SearchType = "card", .SearchText = ItemName})
                Case eOnScreenKeyboardType.RewardsPhoneLookup
                    WeakReferenceMessenger.Default.Send(New RewardsCardLookupMessage With {.SearchType = "phone", .SearchText = ItemName})
                Case eOnScreenKeyboardType.RewardsEmailLookup
                    WeakReferenceMessenger.Default.Send(New RewardsCardLookupMessage With {.SearchType = "email", .SearchText = ItemName})
                Case eOnScreenKeyboardType.DeliveriesVerificationCode
                    Ioc.Default.GetRequiredService(Of DeliveriesViewModel)().NewDeviceVerificationCode = ItemName
                    Ioc.Default.GetRequiredService(Of MainWindowViewModel)().KeyboardVisible = False
                Case eOnScreenKeyboardType.SmsToNumber
                    Ioc.Default.GetRequiredService(Of SmsEditorViewModel)().ToNumber = ItemName
                    Ioc.Default.GetRequiredService(Of MainWindowViewModel)().KeyboardVisible = False
                Case eOnScreenKeyboardType.SmsMessage
                    Ioc.Default.GetRequiredService(Of SmsEditorViewModel)().Message = ItemName
                    Ioc.Default.GetRequiredService(Of MainWindowViewModel)().KeyboardVisible = False
            End Select
            ' Reached after every case, including types that match no Case, so the keyboard closes
            ' whenever no exception was thrown.
            ServiceReferences.MainWindowRef().KeyboardVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds one character per prep printer id 1 through 12, "1" when selected, e.g. printers 1
    ''' and 3 selected give "101000000000". The do-not-print entry with id 0 and any id above 12 are
    ''' not represented. An exception yields the all-unselected string.
    ''' </summary>
    Private Function PrepPrinterString() As String
        Try
            Dim selection As String = ""
            For printerId As Integer = 1 To 12
                selection &= If(PrepPrinterIsSelected(printerId), "1", "0")
            Next
            PrepPrinterString = selection
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            PrepPrinterString = "000000000000"
        End Try
    End Function

    Private Function PrepPrinterIsSelected(prepPrinterId As Integer) As Boolean
        Try
            ' Returns False when no printer has the id, and the first match's IsSelected when
            ' several do.
            PrepPrinterIsSelected = PrepPrinters.Where(Function(x) x.PrepPrinterId = prepPrinterId).Select(Function(x) x.IsSelected).DefaultIfEmpty(False).FirstOrDefault
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            PrepPrinterIsSelected = False
        End Try
    End Function

End Class
