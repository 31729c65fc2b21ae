Imports PosExtensions
Imports PosExtensions._settleScreenClasses
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports CommunityToolkit.Mvvm.Messaging

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

#Region "Numberpad Input"

    ''' <summary>
    ''' buttonId "100" adds the entry, "99" clears it, the decimal separator appends itself, and any
    ''' other value is taken as a digit. DiscountOneTimeMethod 0 is a fixed amount and 1 is a
    ''' percentage.
    ''' </summary>
    Private Async Function DiscountNumberPadButtonClicked(ByVal buttonId As String) As Task

        Try

            DiscountErrorVisible = False

            Select Case buttonId
                'Tried to add discount manually
                Case "100"
                    ' On Android no override prompt is offered, so the add is silently ignored.
                    If (Not CurrentUser.CurrentPermission.AllowManualDiscounts) Then

                        If Not StartupParameters.IsAndroidDevice() Then

                            ShowPermissionOverride("AllowManualDiscounts")

                            ' Continue only if the override granted the permission.
                            If Not Dataservice.PermissionOverrideValue Then
                                Exit Function
                            End If

                        Else

                            Exit Function

                        End If

                    End If

                    ' The percent sign is removed so percentage text can pass IsNumeric and CDbl.
                    Dim digitEntry As String = Replace(DiscountAmountText, "%", "")

                    Dim DiscountValid As Boolean

                    'Checks for discount validity based off of how method of calculation
                    If (DiscountOneTimeMethod = 0) Then
                        'Discount amount cannot be greater than Current Order Total
                        DiscountValid = (IsNumeric(digitEntry) AndAlso CDbl(digitEntry) <= CurrentOrderInfo.OrderTotal)
                    Else
                        'Discount amount cannot be greater than 100 (100%)
                        DiscountValid = (IsNumeric(digitEntry) AndAlso CDbl(digitEntry) > 0 And CDbl(digitEntry) <= 100)
                    End If

                    If DiscountValid Then

                        ' VAT fixed amounts are checked by the server first. The returned discount
                        ' is then applied like a normal discount, through its id.
                        If VatTax AndAlso DiscountOneTimeMethod = 0 Then

                            Dim verifiedDiscount As Discount


                            verifiedDiscount = Await HttpClient.VerifyOneTimeFixedDiscount(CDbl(digitEntry))

                            ' The name check keeps a repeated amount from adding a second copy to
                            ' either list.
                            If (Not DiscountsAllList.Where(Function(f) f.DiscountName = verifiedDiscount.DiscountName).Any) Then

                                DiscountsAllList.Add(verifiedDiscount)
                                Dataservice.Discounts.Add(verifiedDiscount)

                            End If

                            DiscountAddButtonClicked(verifiedDiscount.DiscountId, False)

                        Else

                            'Add a fake discount
                            Dim newFake As New Discount

                            newFake.CurrentDiscountGuid = Guid.NewGuid.ToString
                            newFake.DiscountName = manualDiscountText
                            newFake.UserId = CurrentUser.UserId
                            newFake.Method = 0
                            newFake.Amount = CDbl(digitEntry)
                            newFake.VatAmount = newFake.Amount
                            newFake.CurrentDiscountAmount = newFake.Amount
                            newFake.CurrentDiscountItemTaxRateId = 1
                            newFake.CurrentDiscountItemCount = 1
                            ' 99999 marks a fixed one-time discount and 88888 a percentage one.
                            ' The description below relies on these ids to choose between currency
                            ' and percent text.
                            newFake.DiscountId = If(DiscountOneTimeMethod = 0, 99999, 88888)
                            newFake.AllowOtherDiscounts = True
                            newFake.Calculation = DiscountOneTimeMethod
                            ' Only percentage one-time discounts are applied before tax.
                            newFake.PreTax = (DiscountOneTimeMethod = 1)
                            newFake.Automatic = False
                            ' A fixed 10 is shown as currency. A percentage 10 is shown as "10%",
                            ' with no decimals.
                            newFake.DiscountCalculationAmountDescription = If(newFake.DiscountId = 99999, FormatCurrency(newFake.CurrentDiscountAmount), FormatNumber(newFake.CurrentDiscountAmount, 0) & "%")
                            newFake.Disable = False
                            ' With no time restriction, every day enabled and a zero order
                            ' minimum, this discount is not limited by date, time or order type.
                            newFake.StartDate = Now
                            newFake.EndDate = Now
                            newFake.RestrictTime = False
                            newFake.StartTime = Now
                            newFake.EndTime = Now
                            newFake.OrderMinimum = 0
                            newFake.OrderTypeId = 0
                            newFake.IdenticalDiscountsPerTicket = 1
                            newFake.ItemsPerTicket = 99
                            newFake.MenuItemAssignment = False
                            newFake.PizzaSizeStyle = False
                            newFake.RequiredChoices = 0

                            newFake.Day1 = True
                            newFake.Day2 = True
                            newFake.Day3 = True
                            newFake.Day4 = True
                            newFake.Day5 = True
                            newFake.Day6 = True
                            newFake.Day7 = True
                            newFake.ExcludeBarItems = False

                            ' The one-time discount goes only into the current list. It is never
                            ' added to DiscountsAllList or Dataservice.Discounts.
                            DiscountsCurrentList.Add(newFake)

                        End If

                        ' The entry is cleared before totals are recalculated so the applied
                        ' discount shows right away.
                        DiscountAmountText = String.Empty
                        GetTotals(CurrentOrderInfo, GuestCheckList)

                    Else

                        'Invalid discount appears after clicking add button
                        DiscountErrorVisible = True

                    End If

                Case "99" 'Backspace
                    ' "99" clears the whole entry, not just one character.
                    DiscountAmountText = String.Empty


                Case CurrencyDecimalSeparator
                    ' The separator is appended as typed and is not passed through CurrencyField.
                    DiscountAmountText = DiscountAmountText & CurrencyDecimalSeparator

                Case Else
                    'Fixed amount entries are limited in length
                    If (((DiscountOneTimeMethod = 0) AndAlso Len(DiscountAmountText) < NumberPadInputLimit) Or (DiscountOneTimeMethod = 1)) Then

                        Dim newString As String = DiscountAmountText & buttonId
                        'Currency Fields are different from regular strings
                        If (DiscountOneTimeMethod = 0) Or fractionalPercentageDiscounts Then

                            ' buttonId plus 48 is the character code of that digit, so "7" is
                            ' passed as 55. A non-digit buttonId would throw here and only be
                            ' logged.
                            DiscountAmountText = CurrencyField(newString, (CInt(buttonId) + 48), True)
                        Else
                            DiscountAmountText = newString
                        End If

                        'Check for value greater than limit
                        If DiscountOneTimeMethod = 0 Then
                            'The input amount cannot be larger than the order total
                            If (CDbl(DiscountAmountText) > CurrentOrderInfo.OrderTotal) Then
                                ' Going over the limit clears the whole entry instead of dropping
                                ' the last digit. For example, typing 25 on a 20.00 order leaves
                                ' the field empty.
                                DiscountAmountText = ""
                            End If
                        Else
                            'Percentage discounts can't exceed 100%
                            If (CDbl(DiscountAmountText) > 100) Then
                                DiscountAmountText = ""
                            End If
                        End If

                    Else

                        'Invalid discount appears after clicking add button
                        DiscountErrorVisible = True

                    End If


            End Select
        Catch ex As Exception

            ' Failures are only logged, and the keypad keeps its current text.
            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

#End Region

#Region "Random Weight"

    Private Async Function AddRandomWeight(ByVal barcodeScan As String) As Task

Add_Random_Weight_Input:

        Try

            ' An empty scan adds nothing and leaves the last-scanned label unchanged.
            If barcodeScan = String.Empty Then Exit Function

            Dim tempGuestCheck As New GuestCheck

            Dim foundGuestCheck As Boolean = False

            Dim barcodeItemPrice As Double = 0 'only set if RegularMenu item found
            Dim currentEventPrice As Double = 0

            'This will be for the new menu item to be entered into the current TicketDetail
            Dim menuItem As New TicketDetail

            'We'll use this for later in garbage control
            menuItem.ItemNameLength = itemNameLength
            menuItem.AppThemeDark = Dataservice.AppTheme.AppThemeDark.ToString

            'We want the label to show the string value scanned
            RetailLastBarcodeScanned = $"{TT_LASTBARCODESCANNED}: {barcodeScan}"

            ' Price and PLU are both read from the same scan using the configured format and
            ' prefix.
            barcodeItemPrice = Utilities.MiscUtilities.RandomWeightPrice(barcodeScan, randomWeightBarcodeFormat, randomWeightBarcodePrefix)

            Dim BarcodePlu = Utilities.MiscUtilities.RandomWeightPlu(barcodeScan, randomWeightBarcodeFormat, randomWeightBarcodePrefix)

            ' A PLU of 0 means the barcode could not be read. Only the label reports it, and no
            ' item is added.
            If BarcodePlu = 0 Then

                RetailLastBarcodeScanned = $"{TT_INVALIDPLU} ({BarcodePlu})"
                RetailVisible = True
                Exit Function

            End If

            'See if the barcode has a RegularItem entry
            Dim RegularItemFound = RegularMenuItems.Where(Function(r) (r.RegularItemId = BarcodePlu)).FirstOrDefault

            If RegularItemFound Is Nothing Then
                ' An unknown PLU produces a critical notification and nothing is added to any
                ' check.
                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                                                    .Message = "Random weight barcode PLU not found. Verify that the following PLU is assigned to a menu item and try again: " & vbCrLf & vbCrLf & "PLU " & BarcodePlu,
                                                    .MessageType = NotificationMessageType.Critical,
                                                    .Title = "PLU Error"
                                                })
                Exit Function
            End If

            EventPricingText = String.Empty

            'Check if this item can be discounted during the event pricing. This requires that the menu item has not been set to excluded and the event has the proper setup. We look at the AddGuestCheck method above that are almost identical
            If (Not RegularItemFound.ExcludeFromEventPricing) Then
                ' Event pricing applies only when the item is not excluded and the event menu type
                ' is enabled.
                If GetActiveEventMenuTypeEnabled(1) Then currentEventPrice = GetActiveEventAmount()
            End If

            ' Each scan adds its own line with a quantity of 1. Repeated scans are never merged.
            menuItem.Qty = 1
            menuItem.UserId = CurrentUser.UserId
            menuItem.CompUserId = 0
            menuItem.VoidUserId = 0
            menuItem.LineDiscountUserId = 0
            menuItem.PriceChangeUserId = 0
            menuItem.ItemStatusID = eItemStatusID.NewItem
            'Set the text to the menu item name, not the barcode scanned
            menuItem.ItemName = RegularItemFound.ItemName
            menuItem.ItemNameLanguage2 = RegularItemFound.Language2
            'Price should be the price we got initially from the barcode itself
            menuItem.Price = barcodeItemPrice + currentEventPrice
            menuItem.PriceTotal = barcodeItemPrice + currentEventPrice
            menuItem.PriceEach = barcodeItemPrice + currentEventPrice
            'XMLPrice should remain just the price
            menuItem.OriginalPrice = menuItem.PriceEach
            menuItem.ItemId = RegularItemFound.RegularItemId 'The ItemID of this new item should be the PLU we found in the Barcode list
            menuItem.ItemType = eItemTypeId.RegularItems
            menuItem.TaxRateId = RegularItemFound.TaxRateId
            menuItem.Modifiers = New Collections.ObjectModel.ObservableCollection(Of TicketDetail)
            menuItem.HoldTime = Now
            menuItem.OrderItemGuid = Guid.NewGuid.ToString
            'PrepPrinter has to have a reference to the ticket delay printer. This should still work
            menuItem.PrepPrinterString = Utilities.MiscUtilities.PrepPrinterBinaryString(RegularItemFound.Prep1,
                                                                                        RegularItemFound.Prep2,
                                                                                        RegularItemFound.Prep3,
                                                                                        RegularItemFound.Prep4,
                                                                                        RegularItemFound.Prep5,
                                                                                        RegularItemFound.Prep6,
                                                                                        RegularItemFound.Prep7,
                                                                                        RegularItemFound.Prep8,
                                                                                        RegularItemFound.Prep9,
                                                                                        RegularItemFound.Prep10,
                                                                                        RegularItemFound.Prep11,
                                                                                        RegularItemFound.Prep12)
            'Needs to be showing custom labels
            menuItem.LabelPrinterString = Utilities.MiscUtilities.LabelPrinterBinaryString(RegularItemFound.Label1,
                                                                                        RegularItemFound.Label2,
                                                                                        RegularItemFound.Label3,
                                                                                        RegularItemFound.Label4,
                                                                                        RegularItemFound.Label5)
            menuItem.RevenueCenterId = RegularItemFound.RevenueCenterId
            ' Weight is the barcode price divided by the item's unit price and leaves out the
            ' event amount. For example, 7.50 / 3.00 gives "<weight>2.50</weight>".
            menuItem.PrepText2 = "<weight>" & FormatNumber(barcodeItemPrice / CDbl(RegularItemFound.Price), 2) & "</weight>" 'This will hold the total weight of the discounted item
            menuItem.InventoryAdjust = 1 'Make sure the correct amount is being removed

            'We don't want any of this if the Item isn't found
            If (menuItem.ItemId = 0) Then Exit Function

            'Need to look for the proper GC
            For Each existingCheck As GuestCheck In GuestCheckList

                ' Only the first check matching the current guest gets the item.
                If (existingCheck.GuestID = CurrentOrderInfo.CurrentGuestId) Then

                    existingCheck.OrderItems.Add(menuItem)

                    SelectedOrderItem = menuItem

                    foundGuestCheck = True

                    Exit For

                End If

            Next

            'If no gc found for current guest, create new gc for guest.
            If Not foundGuestCheck Then

                ' A new check is created only when the current guest has none, so each scan lands
                ' on exactly one check.
                tempGuestCheck.GuestID = CurrentOrderInfo.CurrentGuestId
                tempGuestCheck.OrderItems.Add(menuItem)
                SelectedOrderItem = menuItem
                GuestCheckList.Add(tempGuestCheck)
                foundGuestCheck = True

            End If


            'Make sure we have everything set correctly for adding new guest items
            SetGuestCheckSelectedItemIndex()

            'We also want to calculate the line item count
            GetTotals(CurrentOrderInfo, GuestCheckList)

            'Lastly we send the name and price of the item out to the pole display, if any.
            PoleDisplayOutput(menuItem.ItemName, FormatCurrency(menuItem.PriceEach), False)

        Catch ex As Exception

            ' On failure the item may already be on a check before totals and the pole display are
            ' updated.
            ErrorLog.WriteErrorLog(ex)

        End Try

    End Function

#End Region

End Class
End Namespace
