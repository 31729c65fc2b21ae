' Adds scanned retail items to the order, reprices a weighed bulk item, checks recipe stock before
' a sale, and looks up rewards cards through the cloud service. Barcode and weight handling both
' resolve items against RegularMenuItems and then write into the current order. Weight changes
' write into SelectedOrderItem. User feedback goes out as WeakReferenceMessenger messages rather
' than return values. Each method catches its own exceptions and writes them to the error log, so
' callers never see a failure thrown.
Imports LormeTia
Imports CloudClient.DatabaseRoutines
Imports CommunityToolkit.Mvvm.Messaging
Imports HttpClientAPI
Imports Newtonsoft.Json
Imports PosExtensions
Imports Microsoft.VisualBasic

Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel
        Inherits Base.BaseViewModel

        Public Async Function AddSku(barcodeScan As String, Optional skipRetailInventoryCheck As Boolean = False) As Task
            Try
                Dim result As Boolean
                Dim upc As String
                ' An empty scan is ignored silently; no lookup is made and no warning is shown.
                If barcodeScan = String.Empty Then Return
                upc = String.Empty
                ' Random-weight barcodes carry their own price or weight data, so they take a
                ' separate path and skip every SKU trimming rule below.
                If PosExtensions.Utilities.MiscUtilities.IsRandomWeightBarcode(barcodeScan, randomWeightBarcodePrefix) Then
                    Await AddRandomWeight(barcodeScan)
                    Return
                End If
                ' Drops the last two characters, e.g. "012345678905XY" becomes "012345678905". A
                ' scan shorter than two characters gives a negative length, which throws and ends
                ' in the error log.
                If trimBarcodeTrailingCharacters Then barcodeScan = Strings.Left(barcodeScan, Strings.Len(barcodeScan) - 2)
                ' Codes of eight characters or fewer are treated as possible UPC-E. Only the
                ' expansion path trims whitespace before converting.
                If Strings.Len(barcodeScan) <= 8 Then
                    If expandUPCEBarcodeToUPCA Then
                        upc = PosExtensions.Utilities.MiscUtilities.UpcEtoA(Strings.Trim(barcodeScan))
                    Else
                        upc = barcodeScan
                    End If
                Else
                    upc = barcodeScan
                End If
                ' Removes the first character of upc.
                If trimBarcodeLeadingDigit Then upc = Strings.Right(upc, Strings.Len(upc) - 1)
                ' Guards against trimming leaving nothing, e.g. a one-character code with the
                ' leading digit removed.
                If Strings.Len(upc) < 1 Then Return
                ' Set before the lookup, so the last scanned code is shown even when no item
                ' matches.
                RetailLastBarcodeScanned = $"{TT_LASTBARCODESCANNED}: {upc}"
                Dim p As RegularMenu
                ' Matches on SKU, and if several items share a code the first one wins.
                p = RegularMenuItems.Where(Function(a) a.SKU = upc).FirstOrDefault
                If p Is Nothing = False Then
                    ' The caller's choice to skip the stock check is passed through unchanged.
                    result = Await AddRegularMenuItemAsync(p.RegularItemId, skipRetailInventoryCheck, False)
                Else
                    WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {
                        .Message = "Item barcode not found",
                        .MessageType = NotificationMessageType.Warning,
                        .Title = "SKU Lookup Error"
                    })
                End If
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Public Async Function BulkItemWeightChange(itemWeight As Double) As Task
            Try
                If IsNumeric(itemWeight) = True Then
                    ' Assumes SelectedOrderItem is set and matches a menu item; otherwise the
                    ' NullReferenceException is caught and logged.
                    Dim item As RegularMenu = RegularMenuItems.Where(Function(a) a.RegularItemId = SelectedOrderItem.ItemId).FirstOrDefault
                    Dim itemPrice As Double = SpecialPriceRegularMenuItem(item)
                    Dim orgPrice As Double = itemPrice
                    ' Example: a base price of 4.00, weight 2.5 and multiplier 1 give 10.00.
                    ' PriceEach and PriceTotal both get this full extended price.
                    itemPrice = itemPrice * itemWeight * item.PriceByWeightMultiplier
                    ' The weight is stored in PrepText2 wrapped in weight tags, after the
                    ' multiplier is applied.
                    SelectedOrderItem.PrepText2 = "<weight>" & itemWeight * item.PriceByWeightMultiplier & "</weight>"
                    SelectedOrderItem.PriceEach = itemPrice
                    SelectedOrderItem.PriceTotal = itemPrice
                    ' The original unit price is kept in the name, e.g. "2.5<unit> Apples
                    ' (4.00/<unit>)".
                    SelectedOrderItem.ItemName = itemWeight & weightScaleUnit & " " & item.ItemName & " (" & Strings.FormatNumber(orgPrice, 2) & "/" & weightScaleUnit & ")"
                    PriceChangeVisible = False
                    GetTotals(CurrentOrderInfo, GuestCheckList)
                    Await MenuCategorySelected(SelectedMenuCategoryId)
                Else
                    WeakReferenceMessenger.Default.Send(New StandardMessages.XamarinSnackBarMessage() With {.BackgroundColor = "red", .TextColor = "white", .Text = "Enter the weight to continue"})
                End If
                ' Two pages are popped and the success snackbar is sent whichever branch ran.
                WeakReferenceMessenger.Default.Send(New StandardMessages.XamarinPopAsyncMessage())
                WeakReferenceMessenger.Default.Send(New StandardMessages.XamarinPopAsyncMessage())
                WeakReferenceMessenger.Default.Send(New StandardMessages.XamarinSnackBarMessage() With {.BackgroundColor = "darkgreen", .TextColor = "white", .Text = $"{BulkItemSelected.ItemName} weight updated"})
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function RetailInventoryVerification(item As RegularMenu, qtyMultiplier As Double) As Task(Of VerifyRetailInventoryResult)
            Dim result As VerifyRetailInventoryResult
            Try
                result = New VerifyRetailInventoryResult
                ' An item with no recipe always passes, without any server call.
                If item.Recipe.Count = 0 Then
                    result.IsSuccessful = True
                    Return result
                End If
                For Each ing In item.Recipe
                    ' Stock on hand is fetched from the server once per ingredient, so a long
                    ' recipe means several round trips.
                    Dim onhand As Double = Await HttpClient.GetInventoryItemQuantityRemaining(ing.InventoryId)
                    Dim onorder As Double = RetailInventoryCurrentOrder(item, ing)
                    Dim requested As Double = ing.Quantity * qtyMultiplier
                    result.ItemName = item.ItemName
                    result.QuantityOnHand = onhand
                    result.QuantityAlreadyOnOrder = onorder
                    result.QuantityRequested = requested
                    ' Stock is short when the request exceeds what is left after this order's own
                    ' use. Example: on hand 10, already on order 7, ingredient 2 × quantity 2 = 4,
                    ' and 4 > 3, so it fails.
                    If requested > onhand - onorder Then
                        result.IsSuccessful = False
                        ' Only a failing result is stored for display. On success the result
                        ' fields hold the last ingredient checked.
                        RetailInventoryVerificationInfo = result
                        Return result
                    End If
                Next
                result.IsSuccessful = True
                Return result
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
                ' An exception yields a success result, so the caller proceeds as if stock were
                ' sufficient.
                Return New VerifyRetailInventoryResult With {.IsSuccessful = True}
            End Try
        End Function

#Region "Rewards"

        Private Async Function RewardsCardLookup(message As StandardMessages.RewardsCardLookupMessage) As Task
            Try
                ' SearchText is URL-escaped and treated as empty when Nothing. SearchType is
                ' appended as given.
                Dim searchString As String = "?searchType=" & message.SearchType & "&searchText=" & System.Uri.EscapeDataString(If(message.SearchText, String.Empty))
                searchString &= "&merchantId=" & Dataservice.MerchantId
                Dim json As String = Await Dataservice.CloudServiceClient.GetRequest("api/rewards/cardidlookup" & searchString)
                ' An empty response means the card was not found.
                If json = "" Then
                    WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {
                        .Message = "Card not found",
                        .MessageType = NotificationMessageType.Warning,
                        .Title = "Card Lookup Error"
                    })
                    Return
                End If
                Dim req As New RewardsCardStatusRequest()
                ' The lookup returns the card id as a quoted JSON string, so the quotes are
                ' stripped before it goes into the status request.
                req.CardId = json.Replace("""", String.Empty)
                req.MerchantId = Dataservice.MerchantId
                searchString = "?id=" & json & "&merchantid=" & Dataservice.MerchantId
                json = Await Dataservice.CloudServiceClient.PostRequest(CloudServiceTransactionType.RewardsCardStatus, "api/rewards/cardstatus", JsonConvert.SerializeObject(req))
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Public Async Function RewardsCardStatusLookup(cardId As String) As Task
            Try
                Dim req As New RewardsCardStatusRequest()
                req.CardId = cardId
                ' The merchant id comes from the stored setting here, not from
                ' Dataservice.MerchantId as in the lookup above.
                req.MerchantId = Await GetStringSetting("MerchantId")
                Dim json As String = Await Dataservice.CloudServiceClient.PostRequest(CloudServiceTransactionType.RewardsCardStatus, "api/rewards/cardstatus", JsonConvert.SerializeObject(req))
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

#End Region

    End Class
End Namespace
