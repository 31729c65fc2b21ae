' Works out order totals and rebuilds per-item charges for the order-entry view model, reading tax
' rates from Dataservice.Taxes and working on the shared GuestCheckList and CurrentOrderInfo.
' GetTotals applies discounts, subtotal, surcharge and gratuity in a fixed order, then builds the
' total and refreshes the guest check and the buttons. Other helpers look up a tax part's value or
' minimum, reset the order's tax fields and the barSubtotal array, or add up bar sales. The
' constructor sets up state, runs InitialSetupXamarin and registers WeakReferenceMessenger
' handlers.
Imports System.Text
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers
Imports SettingsHelpers.ConstantValues
Imports SettingsHelpers.HelperFunctions

Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel
        Inherits BaseViewModel


#Region "SerialPort"
        Dim _buffer As StringBuilder = New StringBuilder

#End Region

#Region "Fields"
        Private lastRegularMenuItemSelected As New LastRegularMenuItemAdded
        ''' <summary>
        ''' The upper bound is 10, so indices 0 through 10 exist; ClearTaxTotals zeroes only 1
        ''' through 10.
        ''' </summary>
        Private barSubtotal(10) As Double
#End Region

#Region "Totals"

        ''' <summary>
        ''' Works out the order's discounts, subtotal, taxes and total from its guest checks: the
        ''' pre-tax discounts go onto the lines first, the order discounts are then taken on the
        ''' new subtotal, and the total is worked out again with them. The order type's surcharge
        ''' and its tax then go on top of the item tax, the gratuity is taken on that, and the total
        ''' takes both.
        ''' </summary>
        Private Sub GetTotals(order As Ticket, guestCheckList As System.Collections.ObjectModel.ObservableCollection(Of GuestCheck))
            Try
                ' A missing order or guest list ends the call before any total or UI state
                ' changes.
                If order Is Nothing OrElse guestCheckList Is Nothing Then Return
                CalculateDiscountsPreTax()
                GetTotalFix(order, guestCheckList)
                CalculateDiscounts(order)
                ' Runs after CalculateDiscounts so the surcharge and gratuity that follow start
                ' from the discounted figures.
                GetTotalFix(order, guestCheckList)
                CalculateSurcharge(order)
                CalculateGratuity(order)
                ' Missing values count as zero, so a subtotal of 20, a delivery charge of 3, a
                ' surcharge of 2, a gratuity of 4 and a discount of 5 give 24.
                order.OrderTotal = order.Subtotal.GetValueOrDefault + order.DeliveryCharge.GetValueOrDefault + order.SurchargeAmount.GetValueOrDefault + order.GratuityAmount.GetValueOrDefault - order.Discount.GetValueOrDefault
                ' Taxes are added only when VatTax is False; with taxes of 1.50, 0.50 and 0, the
                ' total of 24 becomes 26.
                If VatTax = False Then order.OrderTotal += order.Tax1.GetValueOrDefault + order.Tax2.GetValueOrDefault + order.Tax3.GetValueOrDefault
                ' What the totals view shows: the taxes together and the total to the cent.
                order.TaxTotal = order.Tax1.GetValueOrDefault + order.Tax2.GetValueOrDefault + order.Tax3.GetValueOrDefault
                ' Math.Round with two digits and no mode rounds midpoints to even, so 26.125
                ' becomes 26.12, not 26.13.
                order.OrderTotalRounded = Math.Round(order.OrderTotal.GetValueOrDefault, 2)
                ' Raising the change for CurrentOrderInfo makes bindings read the order's new
                ' totals.
                OnPropertyChanged(NameOf(CurrentOrderInfo))
                ' The guest check shows the lines and totals just worked out, and the buttons
                ' that need items follow them.
                FormatSimpleGuestCheck()
                EnableDisableUiControlsFromTotals(guestCheckList)
            Catch ex As Exception
                ' Anything thrown part-way is only logged, and the fields already written keep
                ' their new values.
                ErrorLog.WriteErrorLog(ex, NameOf(GetTotals))
            End Try
        End Sub

        ''' <summary>
        ''' Scans the tax list for the first rate with this id and picks Tax1Value, Tax2Value or
        ''' Tax3Value by taxPart. A missing value gives 0. If taxPart is outside 1 to 3, a matching
        ''' rate returns nothing and the scan goes on, ending in 0.
        ''' </summary>
        Private Function GetTaxRateValue(taxRateId As Integer, taxPart As Integer) As Double
            Try
                For Each t In Dataservice.Taxes
                    If t.TaxRateId = taxRateId Then
                        If taxPart = 1 Then
                            Return t.Tax1Value.GetValueOrDefault
                        ElseIf taxPart = 2 Then
                            Return t.Tax2Value.GetValueOrDefault
                        ElseIf taxPart = 3 Then
                            Return t.Tax3Value.GetValueOrDefault
                        End If
                    End If
                Next
                Return 0
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Follows the same lookup as GetTaxRateValue but reads the minimums. No match, a missing
        ''' minimum and an error all return 0, so a caller can't tell these cases apart.
        ''' </summary>
        Private Function GetTaxRateMinimumCharge(TaxRateID As Integer, TaxPart As Integer) As Double
            Try
                For Each t In Dataservice.Taxes
                    If t.TaxRateId = TaxRateID Then
                        If TaxPart = 1 Then
                            Return t.Tax1Minimum.GetValueOrDefault
                        ElseIf TaxPart = 2 Then
                            Return t.Tax2Minimum.GetValueOrDefault
                        ElseIf TaxPart = 3 Then
                            Return t.Tax3Minimum.GetValueOrDefault
                        End If
                    End If
                Next
                Return 0
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Sets the three tax fields and the three included bar tax fields of the given ticket to
        ''' zero, and clears the shared barSubtotal slots.
        ''' </summary>
        Private Sub ClearTaxTotals(ByRef oi As Ticket)
            Try
                For i = 1 To 10
                    barSubtotal(i) = 0
                Next
                With oi
                    .Tax1 = 0
                    .Tax2 = 0
                    .Tax3 = 0
                    .BarTaxInc1 = 0
                    .BarTaxInc2 = 0
                    .BarTaxInc3 = 0
                End With
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Adds up bar items across every guest check, skipping items marked for removal. The
        ''' item's PriceTotal is added as it is, but each modifier's PriceTotal is multiplied by the
        ''' item's Qty. For example, a quantity of 2 with a PriceTotal of 10 and one modifier at
        ''' 1.50 gives 10 + 3 = 13.
        ''' </summary>
        Private Function GetBarSubtotal() As Double
            Try
                Dim subtotal As Double = 0
                For Each g In GuestCheckList
                    For Each o In g.OrderItems
                        If o.MarkedForRemoval <> True Then
                            If o.ItemType = eItemTypeId.Bar Then
                                subtotal += o.PriceTotal
                                For Each m In o.Modifiers
                                    subtotal += (m.PriceTotal * o.Qty)
                                Next
                            End If
                        End If
                    Next
                Next
                Return subtotal
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return 0
            End Try
        End Function

#End Region

        ''' <summary>
        ''' Sets the selected item, commands, properties and prompts first. It then calls
        ''' InitialSetupXamarin twice, once on a worker thread before the handlers are registered
        ''' and once directly after them.
        ''' </summary>
        Public Sub New()
            Try
                SelectedOrderItem = New TicketDetail
                InitializeCommands()
                InitializeProperties()
                HideAllPrompts()
                ' Wait blocks the constructor until the task ends; a failure comes back as an
                ' AggregateException and falls to the Catch below.
                Task.Run(Function() InitialSetupXamarin()).Wait()
                ' WeakReferenceMessenger holds this recipient weakly, so these registrations don't
                ' keep the view model alive. Registering one message type twice for the same
                ' recipient throws.
                WeakReferenceMessenger.Default.Register(Of UpdateTabletSettleButtonVisibilityMessage)(Me, Sub(s, e) TabletSettleButtonVisible = e.IsVisible)
                WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, AddressOf TakeControl)
                WeakReferenceMessenger.Default.Register(Of ShowSplitMethods)(Me, Sub(s, e) ShowSplitMethods(e.OrderId))
                WeakReferenceMessenger.Default.Register(Of ShowCombineOrder)(Me, Sub(s, e) ShowCombineOrder(e.orderId))
                WeakReferenceMessenger.Default.Register(Of OrderEntrySearchMessage)(Me, Sub(r, m) SearchQueryEntered(m.SearchQuery))
                ' Relaxed delegate conversion lets this handler ignore the recipient and message
                ' arguments.
                WeakReferenceMessenger.Default.Register(Of TimeBasedClockUpdateTimeMessage)(Me, Sub() TimeBasedClockUpdateTime())
                WeakReferenceMessenger.Default.Register(Of RewardsCardLookupMessage)(Me, Sub(r, m) LookupRewardsCard(r, m))
                WeakReferenceMessenger.Default.Register(Of RewardsCardStatusResult)(Me, Sub(r, m) ProcessRewardsCardStatus(m))
                WeakReferenceMessenger.Default.Register(Of UpdateSeatingChartId)(Me, Sub(r, m) UpdateSeatingChartID(m.SeatingChartId))
                WeakReferenceMessenger.Default.Register(Of LoadEditorMessage)(Me, Sub(r, m) LoadEditor(m))
                WeakReferenceMessenger.Default.Register(Of UpdateGuestNameMessage)(Me, Sub(r, m) UpdateGuestName(m))

                WeakReferenceMessenger.Default.Register(Of GetMenuItemCountersMessage)(Me, Sub(r, m) GetMenuItemCounters())
                WeakReferenceMessenger.Default.Register(Of StartOrder)(Me, Sub(r, m) StartOrder(m.StartOrderArgs))
                InitialSetupXamarin()
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub


        ''' <summary>
        ''' First strips every container-price and bottle-deposit modifier, then adds them again
        ''' from each item's ContainerCharge and BottleDeposit. Running it again therefore doesn't
        ''' pile up duplicates.
        ''' </summary>
        Private Sub AddRemoveContainerChargeBottleDeposit()
            Try

                For Each guest In GuestCheckList
                    ' ToList copies are enumerated, so RemoveAt on item.Modifiers doesn't break
                    ' the loop over that item's modifiers.
                    For Each item In guest.OrderItems.ToList
                        For Each modifier In item.Modifiers.ToList
                            If modifier.ItemType = eItemTypeId.ContainerPrice Then
                                ' The price is zeroed before the modifier leaves the list, so any
                                ' other reference to this object reads 0.
                                modifier.PriceEach = 0
                                modifier.PriceTotal = 0
                                item.Modifiers.RemoveAt(item.Modifiers.IndexOf(modifier))
                            End If
                            If modifier.ItemType = eItemTypeId.BottleDeposit Then
                                modifier.PriceEach = 0
                                modifier.PriceTotal = 0
                                item.Modifiers.RemoveAt(item.Modifiers.IndexOf(modifier))
                            End If
                            'remove modifier
                        Next
                    Next
                Next

                ' Both the container charge and the bottle deposit are added back only when the
                ' order type's ChargeTakeoutContainers is True; otherwise both stay removed.
                If CurrentOrderInfo.OrderType.ChargeTakeoutContainers.GetValueOrDefault = True Then
                    For Each guest In GuestCheckList
                        For Each item In guest.OrderItems
                            If item.ContainerCharge.GetValueOrDefault > 0 Then
                                ' The selection changes as a side effect; after the loops,
                                ' SelectedOrderItem is the last item that got a charge or deposit.
                                SelectedOrderItem = item
                                AddTakeout(item.ContainerCharge.Value)
                            End If
                            If item.BottleDeposit.GetValueOrDefault > 0 Then
                                SelectedOrderItem = item
                                AddBottleDeposit(item.BottleDeposit.Value)
                            End If
                        Next
                    Next
                End If

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub


        Private Function AutoPrintReceipt() As Boolean
            Try
                ' A missing OrderTypeId counts as 0, and when no order type matches,
                ' FirstOrDefault gives False.
                Return (From x In Dataservice.OrderTypes Where x.OrderTypeId = CurrentOrderInfo.OrderTypeId.GetValueOrDefault Select x.AutoPrintReceipt.GetValueOrDefault).FirstOrDefault
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function

    End Class
End Namespace
