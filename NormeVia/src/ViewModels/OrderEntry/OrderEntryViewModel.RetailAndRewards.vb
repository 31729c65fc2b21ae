' Order-entry view-model logic for removing order items, driving the retail item search panel,
' entering rewards cards, toggling payment buttons and recording table status. Most methods only
' change bound view-model properties, and totals are recomputed through GetTotals whenever items
' or the rewards card change. The retail search keeps its mode in retailSearchType and its text in
' the search filter; mode buttons reset the filter and filter buttons build it up, and both then
' call RetailSearchResults. Rewards entry shares RewardsCardNumberPadText across the lookup, reset
' and number-pad methods. Every method catches its own exceptions and logs them under its own
' name.
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports PosExtensions
Imports SettingsHelpers
Imports CommunityToolkit.Mvvm.Messaging
Imports Microsoft.VisualBasic

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits Base.BaseViewModel

    ''' <summary>
    ''' Searches every guest check for the item whose OrderItemGuid matches the selection, removes
    ''' it, and drops a check left with no items.
    ''' </summary>
    Private Sub RemoveOrderItem()
        Try
            Dim index As Integer = 0
            Try
                ' The outer loop runs over a ToList snapshot, so removing a check from
                ' GuestCheckList does not disturb the enumeration.
                For Each guestCheck In GuestCheckList.ToList
                    index += 1
                    For Each item In guestCheck.OrderItems
                        If item.OrderItemGuid = SelectedOrderItem.OrderItemGuid Then

                            ' Leaving the inner loop right after Remove keeps it from continuing
                            ' over a collection that has just changed.
                            guestCheck.OrderItems.Remove(item)
                            If guestCheck.OrderItems.Count = 0 Then
                                GuestCheckList.Remove(guestCheck)
                            End If

                            Exit For
                        End If
                    Next

                    ' index counts checks visited and is compared with the possibly shrunken list.
                    ' With three checks where the first empties, the list drops to two; index 1 <
                    ' 2 continues, then index 2 >= 2 recomputes totals and stops.
                    If GuestCheckList.Count = 0 Or index >= GuestCheckList.Count Then
                        GetTotals(CurrentOrderInfo, GuestCheckList)
                        Exit For
                    End If

                Next
            Catch ex As Exception
                ' A failure inside the search is logged here so the button and popup updates below
                ' still run.
                ErrorLog.WriteErrorLog(ex, "RemoveOrderItem")
            End Try

            RemoveItemUndoButtonVisible = True
            RemoveItemButtonVisible = False
            QuantityVisible = False
            ' Sends the pop message to any recipients registered for this message type on the
            ' default messenger.
            WeakReferenceMessenger.Default.Send(Of XamarinPopAsyncMessage)(New XamarinPopAsyncMessage())
            SelectedOrderItem.OrderItemGuid = "neworder"
            ' Totals are recomputed again whether or not the loop reached its own GetTotals call.
            GetTotals(CurrentOrderInfo, GuestCheckList)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RemoveOrderItem")
        End Try
    End Sub

    Private Sub RetailButtonClicked(buttonId As String)
        Try
            ' The id is upper-cased, so matching ignores case; an id that matches no case leaves
            ' all state unchanged.
            Select Case buttonId.ToUpper
                Case "RETAIL"
                    ' Opening the panel first resets it to a name search with an empty filter, so
                    ' it never reopens with a stale search.
                    If RetailVisible = False Then
                        'Show the Retail Interface
                        RetailStartOver()
                        RetailVisible = True
                    Else
                        'Hide the Retail Interface 
                        RetailVisible = False
                    End If
                Case "RETAILBACKTOMENU"
                    'Hide the Retail Interface 
                    RetailVisible = False
                ' Each search mode sets exactly one of the four Selected flags, shows the letter
                ' pad for names, the number pad for PLU and SKU, neither for favorites, then
                ' clears the filter and reruns the search.
                Case "RETAILSEARCHBYNAME"
                    retailSearchType = eRetailSearchType.ByName
                    RetailLetterButtonsVisible = True
                    RetailNumberButtonsVisible = False
                    RetailSearchByNameSelected = True
                    RetailSearchByPLUSelected = False
                    RetailSearchBySKUSelected = False
                    RetailShowFavoritesSelected = False
                    RetailSearchFilter = String.Empty
                    RetailSearchResults()
                Case "RETAILSEARCHBYPLU"
                    retailSearchType = eRetailSearchType.byPLU
                    RetailLetterButtonsVisible = False
                    RetailNumberButtonsVisible = True
                    RetailSearchByNameSelected = False
                    RetailSearchByPLUSelected = True
                    RetailSearchBySKUSelected = False
                    RetailShowFavoritesSelected = False
                    RetailSearchFilter = String.Empty
                    RetailSearchResults()
                Case "RETAILSEARCHBYSKU"
                    retailSearchType = eRetailSearchType.BySKU
                    RetailLetterButtonsVisible = False
                    RetailNumberButtonsVisible = True
                    RetailSearchByNameSelected = False
                    RetailSearchByPLUSelected = False
                    RetailSearchBySKUSelected = True
                    RetailShowFavoritesSelected = False
                    RetailSearchFilter = String.Empty
                    RetailSearchResults()
                Case "RETAILSHOWFAVORITES"
                    retailSearchType = eRetailSearchType.favorites
                    RetailLetterButtonsVisible = False
                    RetailNumberButtonsVisible = False
                    RetailSearchByNameSelected = False
                    RetailSearchByPLUSelected = False
                    RetailSearchBySKUSelected = False
                    RetailShowFavoritesSelected = True
                    RetailSearchFilter = String.Empty
                    RetailSearchResults()
            End Select


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RetailButtonClicked")
        End Try

    End Sub

    ''' <summary>
    ''' Builds a plain-text label: a blank first line, the item name with each "(" moved onto its
    ''' own line, the price line, and a closing "." line. For example, "Coffee (1 lb)" prints as
    ''' "Coffee " and "(1 lb)" on separate lines.
    ''' </summary>
    Private Sub PrintBulkItemLabel(item As TicketDetail)
        Try

            Dim printString As String = vbCrLf
            printString += Replace(item.ItemName, "(", vbCrLf & "(") & vbCrLf
            printString += TT_PRICE & " " & FormatCurrency(item.PriceTotal) & vbCrLf & "." & vbCrLf

            ' Uses the device settings whose LabelPrinterId is 1; if none exists, FirstOrDefault
            ' yields Nothing and that is what is passed to PrintLabel.
            Dim printSetting = Dataservice.LabelPrinterDeviceSettings.Where(Function(x) x.LabelPrinterId = 1).FirstOrDefault
            _labelPrint.PrintLabel(printSetting, printString, Dataservice.LabelPrinterSettings)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "PrintBulkItemLabel")
        End Try

    End Sub

    ''' <summary>
    ''' Totals how much of one inventory item the new regular items across all guest checks would
    ''' use. A recipe line of 2 on a menu item ordered with quantity 3 adds 6.
    ''' </summary>
    Private Function RetailInventoryCurrentOrder(regularItemId As RegularMenu, recipeItem As InventoryItemAssignment) As Double
        Try
            Dim total As Double = 0

            For Each check In Me.GuestCheckList
                For Each item In check.OrderItems.Where(Function(x) x.ItemType = eItemTypeId.Regular And x.ItemStatusID = eItemStatusID.NewItem)
                    ' If no regular menu item has the order item's ID, reading Recipe throws; the
                    ' catch logs it and the function returns 0.
                    Dim recipe = RegularMenuItems.Where(Function(x) x.RegularItemId = item.ItemID).FirstOrDefault.Recipe
                    For Each regItem In recipe
                        If regItem.ItemId = recipeItem.ItemId Then
                            total += regItem.Quantity * item.Qty
                        End If
                    Next
                Next
            Next

            Return total
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RetailInventoryCurrentOrder")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns False for every input.
    ''' </summary>
    Private Function RetailItemAlreadyOnTicket(itemId As Integer, itemTypeId As Integer) As Boolean
        Try
            Return False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RetailItemAlreadyOnTicket")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Handles the search keypad: "*" shows all items, "**" clears the filter, "BS" deletes one
    ''' character, and any other id is appended as typed text.
    ''' </summary>
    Private Sub RetailSearchFilterButtonClicked(buttonId As String)
        Try

            If buttonId = "*" Then
                ' The backing field is written directly here and below rather than through the
                ' RetailSearchFilter property.
                _RetailSearchFilter = "*"
                ' Favorites mode has no case here, so the displayed filter text keeps its previous
                ' value.
                Select Case retailSearchType
                    Case eRetailSearchType.ByName
                        RetailSearchFilterText = TT_ALLITEMSSHOWN
                    Case eRetailSearchType.byPLU
                        RetailSearchFilterText = TT_ALLPLUITEMSSHOWN
                    Case eRetailSearchType.BySKU
                        RetailSearchFilterText = TT_ALLSKUITEMSSHOWN
                End Select
            ElseIf buttonId = "**" Then
                _RetailSearchFilter = String.Empty
                RetailSearchFilterText = TT_SEARCHRESULTSCLEARED
            Else
                ' A wildcard left from an earlier press is discarded before typing starts, so "*"
                ' followed by "C" gives "C" rather than "*C".
                If _RetailSearchFilter = "*" Or _RetailSearchFilter = "**" Then
                    _RetailSearchFilter = String.Empty
                End If
                If buttonId <> "BS" Then
                    _RetailSearchFilter += buttonId.ToString
                Else
                    ' Backspace on an empty filter is ignored; "AB" becomes "A".
                    If Len(_RetailSearchFilter) > 0 Then
                        _RetailSearchFilter = Left(_RetailSearchFilter, Len(_RetailSearchFilter) - 1)
                    End If
                End If
                ' The caption reflects the match rule of each mode: name contains the text, PLU
                ' and SKU start with it.
                Select Case retailSearchType
                    Case eRetailSearchType.ByName
                        RetailSearchFilterText = TT_ITEMNAMECONTAINS & " " & _RetailSearchFilter.ToString
                    Case eRetailSearchType.byPLU
                        RetailSearchFilterText = TT_ITEMPLUSTARTSWITH & " " & _RetailSearchFilter.ToString
                    Case eRetailSearchType.BySKU
                        RetailSearchFilterText = TT_ITEMSKUSTARTSWITH & " " & _RetailSearchFilter.ToString
                End Select
            End If

            RetailSearchResults()

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RetailSearchFilterButtonClicked")
        End Try

    End Sub

    Private Sub RetailSearchResults()

    End Sub

    ''' <summary>
    ''' Puts the retail panel into name-search mode with letter buttons, an empty filter and the
    ''' cleared-results caption; RetailButtonClicked calls it before showing the panel.
    ''' </summary>
    Private Sub RetailStartOver()
        Try
            retailSearchType = eRetailSearchType.ByName
            RetailLetterButtonsVisible = True
            RetailNumberButtonsVisible = False
            RetailSearchByNameSelected = True
            RetailSearchByPLUSelected = False
            RetailSearchBySKUSelected = False
            RetailShowFavoritesSelected = False
            RetailSearchFilter = String.Empty
            RetailSearchFilterText = TT_SEARCHRESULTSCLEARED
            RetailSearchResults()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RetailStartOver")
        End Try

    End Sub

    Private Sub CalculateRewardsPoints()
        Try
            Select Case Dataservice.RewardsServiceSettings.Method

            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CalculateRewardsPoints")
        End Try
    End Sub

    ''' <summary>
    ''' Show the view according to which method of looking up a rewards card is chosen
    ''' </summary>
    Private Sub RewardsLookupMethod(method As String)
        Try
            ' Method names are matched case-sensitively in lower case; any other value does
            ' nothing.
            Select Case method
                Case "qrcode"
                    RewardsQRCodeScanVisible = True
                Case "card"
                    ' The card number pad is cleared before it is shown so earlier digits are not
                    ' carried into a new lookup.
                    RewardsCardNumberPadText = String.Empty
                    RewardsCardNumberPadVisible = True
                Case "phone"
                    ShowKeyboard(eOnScreenKeyboardType.PhoneNumber, "ENTER THE PHONE NUMBER", 50, "", "", 0, False)
                Case "email"
                    ShowKeyboard(eOnScreenKeyboardType.EmailAddress, "ENTER THE EMAIL ADDRESS", 150, "", "", 0, False)
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RewardsLookupMethod")
        End Try
    End Sub

    ''' <summary>
    ''' Clears the typed card number and hides both the QR scanner and the card number pad.
    ''' </summary>
    Private Sub ResetRewardsCardScreen()
        Try
            RewardsCardNumberPadText = String.Empty
            RewardsQRCodeScanVisible = False
            RewardsCardNumberPadVisible = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ResetRewardsCardScreen")
        End Try
    End Sub

    Private Sub ProcessRewardsCardStatus(result As RewardsCardStatusResult)
        Try
            ' Only NotFound currently changes visible state; the other statuses match and do
            ' nothing. A Nothing result or card throws and is logged.
            Select Case result.Card.Status
                Case Enums.RewardsCardStatus.NotFound
                    RewardsCardNotFoundVisible = True
                Case Enums.RewardsCardStatus.NotTied

                Case Enums.RewardsCardStatus.Tied

                Case Enums.RewardsCardStatus.NoPoints


            End Select

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ProcessRewardsCardStatus")
        End Try
    End Sub

    Public Sub RewardsNumberPadButtonClicked(buttonId As String)
        Try
            ' Error messages are hidden on every key press, so they only show for the press that
            ' raised them.
            RewardsCardErrorVisible = False
            RewardsCardNotFoundVisible = False
            Select Case buttonId
                ' Key 100 requires at least five typed characters: "1234" sets the error flag,
                ' while "12345" recomputes totals.
                Case "100"
                    If Len(RewardsCardNumberPadText) < 5 Then
                        RewardsCardErrorVisible = True
                    Else
                        GetTotals(CurrentOrderInfo, GuestCheckList)
                    End If
                Case "101"
                    GetTotals(CurrentOrderInfo, GuestCheckList)
                    RewardsCardVisible = False
                Case "102"
                    RewardsCardNumberPadText = String.Empty
                    RewardsCardNotFoundVisible = False
                    RewardsCardErrorVisible = False
                Case "103"
                    RewardsCardNumberPadText = String.Empty
                    RewardsCardNotFoundVisible = False
                    RewardsCardErrorVisible = False
                Case "99"
                    RewardsCardNumberPadText = String.Empty
                ' Key 88 removes any gift card, gives the order an empty rewards card, then
                ' recomputes totals and closes the view.
                Case "88"
                    CurrentOrderInfo.GiftCard = Nothing
                    CurrentOrderInfo.RewardsCard = New LormeTia.RewardsCard
                    SetRewardsCard()
                    GetTotals(CurrentOrderInfo, GuestCheckList)
                    RewardsCardVisible = False
                Case Else
                    ' Any other id is treated as a digit and appended to the typed number.
                    RewardsCardNumberPadText += buttonId.ToString
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RewardsNumberPadButtonClicked")
        End Try
    End Sub

    Private Sub SetRewardsCard()

    End Sub

    ''' <summary>
    ''' Turns off all four payment and submit buttons together; EnableSubmitButtons turns the same
    ''' four back on, so both need updating when a button is added.
    ''' </summary>
    Private Sub DisableSubmitButtons()
        Try
            SubmitButtonEnabled = False
            CashButtonEnabled = False
            CreditButtonEnabled = False
            SettleButtonEnabled = False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DisableSubmitButtons")
        End Try
    End Sub

    Private Sub EnableSubmitButtons()
        Try
            SubmitButtonEnabled = True
            CashButtonEnabled = True
            CreditButtonEnabled = True
            SettleButtonEnabled = True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "EnableSubmitButtons")
        End Try

    End Sub

    ''' <summary>
    ''' Records a table status event only for a real seating chart; an id of zero or less sends
    ''' nothing.
    ''' </summary>
    Private Sub SaveTableStatus(orderId As Integer, seatingChartId As Integer)
        Try
            If seatingChartId > 0 Then
                ' The event gets a new RowGuid, is marked unsynced and unarchived, uses status id
                ' 4, and is stamped with the local time and the current user.
                Dim tableEvent As New TableStatusEvent With {
                    .Archived = False, .IsSynced = False, .RowGuid = Guid.NewGuid, .SeatingChartId = seatingChartId, .TableStatusId = 4, .TicketId = orderId, .TimeDateStamp = Now, .UserId = CurrentUser.UserId
                   }
                Dataservice.HttpClient.SaveTableStatusEvent(tableEvent)
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SaveTableStatus")
        End Try
    End Sub

End Class
End Namespace
