' Builds the printer and tax choices for misc-item entry and adds a menu modifier to the currently
' selected order item. SetMiscPrepPrinters and SetMiscTaxRates each fill one list property and
' mark a default entry as selected, based on stored settings. AddRegularMenuModifier either
' removes an existing modifier or builds a TicketDetail from the chosen group, level and price. It
' then checks the bar-tab limit and appends the detail to SelectedOrderItem.Modifiers. Both
' branches end with the same refresh calls for totals and modifier buttons, and each method logs
' exceptions instead of rethrowing them.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging
Imports Microsoft.VisualBasic
Imports SettingsHelpers


Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel


    ''' <summary>
    ''' Populates PrepPrinters - used in Misc Item Entry
    '''
    ''' Added list with PrepPrinters.PrepPrinterId = 0 for "No Printing"
    ''' after blank entry for "No Printing", loops through all enabled printers
    ''' in Dataservice.PrepPrinterSettings.PrepPrinterDeviceSettings
    ''' </summary>
    Private Async Function SetMiscPrepPrinters() As Task
        Try
            Dim prepPrinterList As New List(Of PrepPrinter)

            ' iPrepPrinter is only a second reference to prepPrinterLocal, so the fields set
            ' through it land on the object added to the list below.
            Dim iPrepPrinter As PrepPrinter
            Dim prepPrinterLocal As New PrepPrinter

            'SETUP PRINTERLOCAL PrepPrinter
            ' THIS PREP PRINTER DOES NOT PRINT at all; just records the check/order with summary data in the Dataase
            ' This is for factory, tobby, gas, education items,
            ' Basically anything that does not need to go to the kitchen to be prepared.
            iPrepPrinter = prepPrinterLocal
            iPrepPrinter.PrepPrinterId = 0
            iPrepPrinter.PrepPrinterName = TT_DONOTPRINT

            ' When the setting is off, the do-not-print entry starts selected. When it is on, only
            ' an enabled device with Id 1 gets selected in the loop, and if no such device exists,
            ' no entry starts selected.
            If Not (Await GetBooleanSetting("SendMiscItemsToPrep1")) Then iPrepPrinter.IsSelected = True
            iPrepPrinter = Nothing

            prepPrinterList.Add(prepPrinterLocal)

            ' Only enabled devices are listed, in their stored order, after the Id 0 entry.
            For Each iPrepPrinterDeviceSetting In Dataservice.PrepPrinterSettings.PrepPrinterDeviceSettings.Where(Function(x) x.IsEnabled = True)

                prepPrinterLocal = New PrepPrinter
                Dim iPrepPrinterLocal = prepPrinterLocal

                iPrepPrinterLocal.PrepPrinterId = iPrepPrinterDeviceSetting.Id
                iPrepPrinterLocal.PrepPrinterName = iPrepPrinterDeviceSetting.FriendlyName

                ' AndAlso means the setting is read only for the device whose Id is 1. For
                ' example, with the setting on, device 1 is selected and device 2 is not.
                Dim SendMiscItemsToPrep1 As Boolean = (iPrepPrinterDeviceSetting.Id = 1 AndAlso Await GetBooleanSetting("SendMiscItemsToPrep1"))

                If SendMiscItemsToPrep1 Then   ' Setting SendMiscItemsToPrep1 - Send Misc Items to Prep Printer #1  (not intuitive: specifically labeled prep printer #1)
                    iPrepPrinterLocal.IsSelected = True
                Else
                    iPrepPrinterLocal.IsSelected = False
                End If
                ' This clears only the alias; prepPrinterLocal still holds the object added next.
                iPrepPrinterLocal = Nothing

                prepPrinterList.Add(prepPrinterLocal)
            Next

            ' The property is assigned once, after the whole list is built. If an exception is
            ' thrown earlier, MiscPrepPrinters keeps its previous value.
            MiscPrepPrinters = New List(Of PrepPrinter)(prepPrinterList)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function SetMiscTaxRates() As Task
        Try
            ' The setting is read as a Double and compared directly with TaxRateId below.
            Dim iMiscItemTaxRateId As Double = Await GetNumericSetting("DefaultMiscItemTaxRateId")

            ' MiscTaxRates is list of Taxes with Tax1Value (or 2 or 3) > 0 or TaxRateId = 5
            MiscTaxRates = New ObservableCollection(Of Tax)
            ' Or evaluates every condition. A tax is kept if any of its three values is positive,
            ' or if its TaxRateId is 5 whatever its values.
            Dim taxes As IEnumerable(Of Tax) = Dataservice.Taxes.Where(Function(x) x.Tax1Value.GetValueOrDefault > 0 Or x.Tax2Value.GetValueOrDefault > 0 Or x.Tax3Value.GetValueOrDefault > 0 Or x.TaxRateId = 5)
            For Each iTax In taxes
                MiscTaxRates.Add(iTax)
            Next
            ' Select 'TaxRate' (from Taxes table) corresponding to the setting DefaultMiscItemTaxRateId, else TaxRate (1) which should always exist
            Dim selectedTaxId As Double = If(MiscTaxRates.Where(Function(x) x.TaxRateId = iMiscItemTaxRateId).Count > 0, iMiscItemTaxRateId, 1)
            ' Exactly one rate is selected when the fallback exists. For example, a setting of 3
            ' selects rate 3 if it is listed. A setting of 7 that is not listed falls back to rate
            ' 1, and if rate 1 is not listed either, nothing is selected.
            For Each iMiscTaxRate In MiscTaxRates
                iMiscTaxRate.IsSelected = (iMiscTaxRate.TaxRateId = selectedTaxId)
            Next

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True on every handled path, including when the modifier is rejected or nothing is
    ''' added. Returns False only when an exception is caught.
    ''' </summary>
    Private Async Function AddRegularMenuModifier(optionalId As Integer) As Task(Of Boolean)
        Try

            Dim ModifierGroupId As Integer = 0
            Dim ModifierPrefix As String = String.Empty
            Dim ModifierMultiplier As Double = 1
            Dim ModifierCaption As String = String.Empty

            Dim SelectedModifierLevelId As Integer = 0

            Dim ModifierPriceToUse As Double
            Dim SelectedModifierQty As Double = 0

            RequiredModifierMessageVisible = False

            ' When ModifierExistsRemoved returns True, the tap is handled as a removal. Only the
            ' refresh sequence runs and no TicketDetail is built.
            If ModifierExistsRemoved(optionalId) Then
                MandatoryModifierCheckCurrentItem()
                ResetModifierLevelsNew()
                SetGuestCheckSelectedItemIndex()
                GetTotals(CurrentOrderInfo, GuestCheckList)
                MandatoryModifierCheckCurrentItem()
                SetSelectedModifierButtons()
                VerifyModifierGroupSelection()
                Return True
            End If

            ' An unknown optionalId or a null group id leaves ModifierGroupId at 0.
            Dim modifierGroupIdCandidate = modifiers.Where(Function(x) x.OptionalId = optionalId).Select(Function(x) x.OptionalGroupId)
            If modifierGroupIdCandidate.Count > 0 Then
                ModifierGroupId = modifierGroupIdCandidate.FirstOrDefault.GetValueOrDefault
            End If

            For Each modifierGroupsSelection In RegularMenuItemModifierGroupsSelected
                If modifierGroupsSelection.OptionalGroupId = ModifierGroupId Then
                    ' Only the matching group supplies the prefix. If that group is exclusive, the
                    ' other modifiers of the group are removed before this one is added.
                    If modifierGroupsSelection.Exclusive Then RemoveExclusiveModifiersInGroup(ModifierGroupId)
                    ModifierPrefix = If(Len(Trim(modifierGroupsSelection.IngredientsPrefix)) > 0, Trim(modifierGroupsSelection.IngredientsPrefix) & " ", String.Empty)
                End If

                ' The level scan runs once for every selected group, not just the matching one.
                ' The index restarts each time, so the outcome is the same after each pass.
                Dim selectedModifierLevelIndex As Integer = 0

                ' The index is the 1-based position of the last selected level. For example, with
                ' three levels and the second selected, the level id is 2 and that level's caption
                ' and multiplier are used. With none selected, the id stays 0 and the multiplier
                ' stays 1.
                For Each modifierLevel In SelectedModifierLevels
                    selectedModifierLevelIndex += 1
                    If modifierLevel.IsSelected Then
                        ModifierCaption = modifierLevel.ButtonCaption & " "
                        ModifierMultiplier = modifierLevel.QuantityMultiplier.GetValueOrDefault
                        SelectedModifierLevelId = selectedModifierLevelIndex
                    End If
                Next
            Next
            ' Qty.Value throws if the item has no quantity; the exception is caught below and the
            ' method returns False.
            SelectedModifierQty = SelectedOrderItem.Qty.Value

            ' A multiplier above what the group still allows cancels the add. The levels are reset
            ' and the totals recalculated.
            If ModifierMultiplier > ModifierSelectedQtyAllowedToAdd(ModifierGroupId) Then
                ResetModifierLevels()
                GetTotals(CurrentOrderInfo, GuestCheckList)
                Return True
            End If

            Dim td As New TicketDetail With {.ItemNameLength = itemNameLength, .AppThemeDark = Dataservice.AppTheme.AppThemeDark}

            Dim modifier = modifiers.Where(Function(x) x.OptionalId = optionalId).FirstOrDefault

            Dim modifierPrice As Double

            ' Level positions 1 to 5 map to PriceLevel1 to PriceLevel5. Position 0 (no level
            ' selected) or any other value uses the base Price.
            Select Case SelectedModifierLevelId
                Case 1
                    ModifierPriceToUse = modifier.PriceLevel1.GetValueOrDefault
                Case 2
                    ModifierPriceToUse = modifier.PriceLevel2.GetValueOrDefault
                Case 3
                    ModifierPriceToUse = modifier.PriceLevel3.GetValueOrDefault
                Case 4
                    ModifierPriceToUse = modifier.PriceLevel4.GetValueOrDefault
                Case 5
                    ModifierPriceToUse = modifier.PriceLevel5.GetValueOrDefault
                Case Else
                    ModifierPriceToUse = modifier.Price.GetValueOrDefault
            End Select

            ' ModifiersIncludedPrice receives the multiplier in both of its last two arguments and
            ' returns the per-unit price used below.
            modifierPrice = ModifiersIncludedPrice(ModifierGroupId, ModifierPriceToUse, ModifierMultiplier, ModifierMultiplier)

            With td
                .ItemId = modifier.OptionalId
                .ItemStatusID = eItemStatusID.NewItem
                .ItemType = 8
                .ItemName = ModifierPrefix & ModifierCaption & modifier.OptionalName
                .ItemNameLanguage2 = modifier.Language2
                .Qty = SelectedModifierQty
                .UserId = CurrentUser.UserId
                .CompUserId = 0
                .VoidUserId = 0
                .LineDiscountUserId = 0
                .PriceChangeUserId = 0
                ' Prices are rounded to two decimals through a formatted string. PriceTotal
                ' multiplies the unrounded price, so modifierPrice 0.5 with Qty 3 gives PriceEach
                ' 0.50 and PriceTotal 1.50.
                .PriceEach = CDbl(FormatNumber(modifierPrice, 2))
                .PriceTotal = CDbl(FormatNumber(SelectedModifierQty * modifierPrice, 2))
                .OriginalPrice = .PriceEach
                .PrepText = ModifierPrefix & ModifierCaption & modifier.PrepText
                .PreptextLanguage2 = ModifierPrefix & ModifierCaption & modifier.PrepTextLanguage2
                ' The shared OrderItemGuid ties this modifier line to its parent order item.
                .OrderItemGuid = SelectedOrderItem.OrderItemGuid
                .InventoryAdjust = ModifierMultiplier
                .ModifierGuid = modifier.RowGuid.ToString
                .RevenueCenterId = modifier.RevenueCenterId
            End With

            ' The bar-tab check uses the charged total on td. When it fails, td
            ' is dropped before anything is added to the order.
            If BarTabIsOverLimit(td.PriceTotal, eItemTypeId.Modifier, optionalId) Then
                GetTotals(CurrentOrderInfo, GuestCheckList)
                Return True
            End If

            ' The confirmation appears only after the limit check passes, just before the detail
            ' is added.
            WeakReferenceMessenger.Default.Send(Of XamarinSnackBarMessage)(New XamarinSnackBarMessage With {.Text = td.ItemName & " " & TT_ADDEDTOORDER,
                                                                                                                .TextColor = "white", .BackgroundColor = "darkgreen"})

            ' The refresh follows the same order as the removal branch, but
            ' MandatoryModifierCheckCurrentItem runs once here instead of twice.
            SelectedOrderItem.Modifiers.Add(td)
            ResetModifierLevelsNew()
            SetGuestCheckSelectedItemIndex()
            GetTotals(CurrentOrderInfo, GuestCheckList)
            MandatoryModifierCheckCurrentItem()
            SetSelectedModifierButtons()
            VerifyModifierGroupSelection()

            ' send values to 2nd pole display if its enabled
            PoleDisplayOutput(td.ItemName, FormatCurrency(td.PriceTotal), False)

            Return True

        Catch ex As Exception
            ' No rollback happens here, so a failure after the Add leaves the modifier on the
            ' item.
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
End Namespace
