' Manages discounts in the order-entry view model. A discount picked from the full list is added
' to the order's current list after validation and exclusivity checks, can be removed again by its
' per-instance guid, and an ad-hoc percentage discount can be built on demand. CalculateDiscounts
' rebuilds the ticket's Discount total from that current list, and each add or remove ends by
' calling GetTotals with CurrentOrderInfo and GuestCheckList so totals follow list changes.
' Helpers sum pre-tax discounts and discount-excluded item prices over every guest check and work
' out VAT portions. Command properties raise change notification only when a different command is
' assigned.
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ErrorLog

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Each command property below follows one pattern: Object.Equals compares the incoming command
    ''' with the stored one and returns early when they match. Bindings are therefore notified,
    ''' under the property's own name via NameOf, only when the command really changes.
    ''' </summary>
    Public Property BarModifiersCommand As ICommand
        Get
            Return _BarModifiersCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_BarModifiersCommand, value) Then Return
            _BarModifiersCommand = value
            OnPropertyChanged(NameOf(BarModifiersCommand))
        End Set
    End Property

    Public Property GuestCountChangeMobileCommand As ICommand
        Get
            Return _GuestCountChangeMobileCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_GuestCountChangeMobileCommand, value) Then Return
            _GuestCountChangeMobileCommand = value
            OnPropertyChanged(NameOf(GuestCountChangeMobileCommand))
        End Set
    End Property

    Public Property GuestCountChangeNumberPadButtonCommand As ICommand
        Get
            Return _GuestCountChangeNumberPadButtonCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_GuestCountChangeNumberPadButtonCommand, value) Then Return
            _GuestCountChangeNumberPadButtonCommand = value
            OnPropertyChanged(NameOf(GuestCountChangeNumberPadButtonCommand))
        End Set
    End Property

    Public Property CombineOrderButtonCommand As ICommand
        Get
            Return _CombineOrderButtonCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_CombineOrderButtonCommand, value) Then Return
            _CombineOrderButtonCommand = value
            OnPropertyChanged(NameOf(CombineOrderButtonCommand))
        End Set
    End Property

    Public Property TabletStartWithWindowsCommand As ICommand
        Get
            Return _TabletStartWithWindowsCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_TabletStartWithWindowsCommand, value) Then Return
            _TabletStartWithWindowsCommand = value
            OnPropertyChanged(NameOf(TabletStartWithWindowsCommand))
        End Set
    End Property

    ''' <summary>
    ''' Unlike most of its neighbours, this property and CombineSplitCancelCommand are typed as
    ''' RelayCommand rather than ICommand, so only that concrete type can be assigned.
    ''' </summary>
    Public Property ShowModifiersCommand As RelayCommand
        Get
            Return _ShowModifiersCommand
        End Get
        Set(value As RelayCommand)
            If Object.Equals(_ShowModifiersCommand, value) Then Return
            _ShowModifiersCommand = value
            OnPropertyChanged(NameOf(ShowModifiersCommand))
        End Set
    End Property

    Public Property CombineSplitCancelCommand As RelayCommand
        Get
            Return _CombineSplitCancelCommand
        End Get
        Set(value As RelayCommand)
            If Object.Equals(_CombineSplitCancelCommand, value) Then Return
            _CombineSplitCancelCommand = value
            OnPropertyChanged(NameOf(CombineSplitCancelCommand))
        End Set
    End Property

    Public Property TabletSettleButtonVisibleCommand As ICommand
        Get
            Return _TabletSettleButtonVisibleCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_TabletSettleButtonVisibleCommand, value) Then Return
            _TabletSettleButtonVisibleCommand = value
            OnPropertyChanged(NameOf(TabletSettleButtonVisibleCommand))
        End Set
    End Property

    Public Property ChangeGuestNameCommand As ICommand
        Get
            Return _ChangeGuestNameCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_ChangeGuestNameCommand, value) Then Return
            _ChangeGuestNameCommand = value
            OnPropertyChanged(NameOf(ChangeGuestNameCommand))
        End Set
    End Property

    ''' <summary>
    ''' Typed as IAsyncRelayCommand, so the bound command runs asynchronously through the toolkit's
    ''' async relay support.
    ''' </summary>
    Public Property XamarinCustomerSelectedCommand As IAsyncRelayCommand
        Get
            Return _XamarinCustomerSelectedCommand
        End Get
        Set(value As IAsyncRelayCommand)
            If Object.Equals(_XamarinCustomerSelectedCommand, value) Then Return
            _XamarinCustomerSelectedCommand = value
            OnPropertyChanged(NameOf(XamarinCustomerSelectedCommand))
        End Set
    End Property

    Public Property XamarinCancelCommand As ICommand
        Get
            Return _XamarinCancelCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_XamarinCancelCommand, value) Then Return
            _XamarinCancelCommand = value
            OnPropertyChanged(NameOf(XamarinCancelCommand))
        End Set
    End Property

    Public Property XamarinConfirmationCommand As ICommand
        Get
            Return _XamarinConfirmationCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_XamarinConfirmationCommand, value) Then Return
            _XamarinConfirmationCommand = value
            OnPropertyChanged(NameOf(XamarinConfirmationCommand))
        End Set
    End Property

    Public Property XamarinCancelConfirmationCommand As ICommand
        Get
            Return _XamarinCancelConfirmationCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_XamarinCancelConfirmationCommand, value) Then Return
            _XamarinCancelConfirmationCommand = value
            OnPropertyChanged(NameOf(XamarinCancelConfirmationCommand))
        End Set
    End Property

    ''' <summary>
    ''' Linear scan that returns True on the first entry whose DiscountId matches and False for an
    ''' empty list or no match. Any exception raised during the scan is logged and also reported as
    ''' False.
    ''' </summary>
    Private Function DiscountAlreadyOnList(ByVal discountId As Integer, list As List(Of Discount)) As Boolean
        Try
            For Each _discount In list
                If _discount.DiscountId = discountId Then Return True
            Next
            Return False

        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks run in a fixed order: validation of the requested id, then any exclusive discount
    ''' already applied, then exclusivity of the requested discount itself. isSkuScan only adds
    ''' messenger notifications; the on-screen error flag and description are set either way.
    ''' </summary>
    Private Sub DiscountAddButtonClicked(ByVal discountId As Integer, Optional ByVal isSkuScan As Boolean = False)
        Try
            ' Cleared first so an error from an earlier attempt does not stay visible; every
            ' failing path below sets it again.
            DiscountSelectedErrorVisible = False

            ' The second argument is False here, whereas CalculateDiscounts passes True when
            ' revalidating. On failure this path sets no DiscountErrorDescription of its own.
            If Not DiscountValidateSelected(discountId, False, isSkuScan) Then
                DiscountSelectedErrorVisible = True
                Return
            End If

            'if an allow multiple is already in list exit
            For Each _discount In DiscountsCurrentList
                ' A single discount already on the current list that disallows others blocks every
                ' further add, whatever id is requested.
                If _discount.AllowOtherDiscounts = False Then
                    DiscountErrorDescription = "ADDITIONAL DISCOUNTS NOT ALLOWED"
                    DiscountSelectedErrorVisible = True
                    If isSkuScan Then
                        WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Title = "Discount Error", .Message = "Additional discounts not allowed", .MessageType = NotificationMessageType.Error})
                    End If
                    Exit Sub
                End If
            Next

            ' The loop does not stop at the first matching id, so every matching template in
            ' DiscountsAllList is processed.
            For Each _discount In DiscountsAllList
                If _discount.DiscountId = discountId Then
                    If _discount.AllowOtherDiscounts = False Then
                        ' An exclusive discount can join only an empty current list. For example,
                        ' with one discount already applied and the requested one having
                        ' AllowOtherDiscounts False, the add is refused with "DISCOUNT CANNOT BE
                        ' COMBINED".
                        If DiscountsCurrentList.Count > 0 Then
                            DiscountErrorDescription = "DISCOUNT CANNOT BE COMBINED"
                            DiscountSelectedErrorVisible = True
                            If isSkuScan Then
                                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Title = "Discount Error", .Message = _discount.DiscountName + " cannot be combines", .MessageType = NotificationMessageType.Error})
                            End If
                            Exit Sub
                        End If
                    End If
                    ' The clone gets its own new guid and the current user's id, leaving the
                    ' DiscountsAllList template untouched. The guid is what
                    ' DiscountRemoveButtonClicked and DiscountMenuAssignment use to pick out this
                    ' one instance, so the same discount id can appear more than once and each
                    ' copy can be removed separately.
                    Dim _added As Discount = DeepClone(_discount)
                    _added.CurrentDiscountGuid = Guid.NewGuid().ToString
                    _added.UserId = CurrentUser.UserId
                    ' A copy of every entry in DiscountsAllList with this id is added.
                    DiscountsCurrentList.Add(_added)
                    ' Raises a property change for DiscountsCurrentList by its string name after
                    ' the add.
                    OnPropertyChanged("DiscountsCurrentList")
                    If isSkuScan Then
                        WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Title = "Discount Added", .Message = _discount.DiscountName + " added to discounts list", .MessageType = NotificationMessageType.Success})
                    End If
                End If
            Next

            ' Totals are recomputed only after a successful pass; every refusal above exits before
            ' reaching this call.
            GetTotals(CurrentOrderInfo, GuestCheckList)

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the current discounts into a plain List, drops the first entry whose guid matches,
    ''' and then assigns a new ObservableCollection built from that list. The property is replaced
    ''' rather than edited in place. An unknown guid still causes the reassignment and a totals
    ''' recalculation, with no entry removed.
    ''' </summary>
    Private Sub DiscountRemoveButtonClicked(ByVal currentDiscountGuid As String)
        Try
            Dim _list As List(Of Discount) = New List(Of Discount)
            For Each _discount In DiscountsCurrentList
                _list.Add(_discount)
            Next

            For Each _discount In _list
                If _discount.CurrentDiscountGuid = currentDiscountGuid Then
                    ' Exit For follows the removal at once, so the enumerator is never advanced
                    ' over the changed list.
                    _list.Remove(_discount)
                    Exit For
                End If
            Next
            DiscountsCurrentList = New ObservableCollection(Of Discount)(_list)
            _list = Nothing

            GetTotals(CurrentOrderInfo, GuestCheckList)

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a discount that is not taken from DiscountsAllList. The supplied amount becomes both
    ''' Amount and CurrentDiscountAmount and is shown as a whole-number percentage; for example, an
    ''' amount of 15 gives the description "15%". It gets a new guid and the current user's id.
    ''' </summary>
    Private Function DiscountOneTimePercentage(amount As Double) As Discount
        Try

            Dim _discount As New Discount With {
                .CurrentDiscountGuid = Guid.NewGuid().ToString,
                .DiscountName = manualDiscountText,
                .UserId = CurrentUser.UserId,
                .Method = 0,
                .Amount = amount
                }

            _discount.CurrentDiscountAmount = _discount.Amount
            _discount.CurrentDiscountItemTaxRateId = 1
            _discount.CurrentDiscountItemCount = 1
            ' CalculateDiscounts treats id 88888 specially: a discount with this id is neither
            ' reset there nor added into order.Discount.
            _discount.DiscountId = 88888
            _discount.AllowOtherDiscounts = True
            _discount.Calculation = 1
            _discount.PreTax = True

            _discount.Automatic = False
            _discount.DiscountCalculationAmountDescription = FormatNumber(_discount.CurrentDiscountAmount, 0) + "%"

            _discount.Disable = False
            ' The start and end dates and times are all set to the same current moment. The
            ' remaining fields below receive fixed values.
            _discount.StartDate = Now()
            _discount.EndDate = Now()
            _discount.RestrictTime = False
            _discount.StartTime = Now()
            _discount.EndTime = Now
            _discount.OrderMinimum = 0.0
            _discount.OrderTypeId = 0

            _discount.IdenticalDiscountsPerTicket = 99
            _discount.ItemsPerTicket = 99
            _discount.MenuItemAssignment = False

            _discount.PizzaSizeStyle = False
            _discount.RequiredChoices = 0

            _discount.Day1 = True
            _discount.Day2 = True
            _discount.Day3 = True
            _discount.Day4 = True
            _discount.Day5 = True
            _discount.Day6 = True
            _discount.Day7 = True
            _discount.ExcludeBarItems = False

            Return _discount

        Catch ex As Exception
            WriteErrorLog(ex)
            ' On any exception the error is logged and Nothing is returned, so callers must check
            ' for it before use.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Works in two passes over DiscountsCurrentList. First it clears the computed amount, item
    ''' count and tax-rate id of every discount except ids 99999 and 88888. Then it zeroes
    ''' order.Discount and adds back each recomputed amount.
    ''' </summary>
    Private Sub CalculateDiscounts(ByRef order As Ticket)
        Try
            For Each _discount In DiscountsCurrentList
                If _discount.DiscountId <> 99999 And _discount.DiscountId <> 88888 Then
                    _discount.CurrentDiscountAmount = 0
                    _discount.CurrentDiscountItemCount = 0
                    _discount.CurrentDiscountItemTaxRateId = 1
                End If
            Next

            order.Discount = 0.0

            'Drop Post Tax Last Discounts
            For Each _discount In DiscountsCurrentList.Where(Function(x) x.PreTax.Value = False Or x.MenuItemAssignment.Value = False)
                If _discount.DiscountId <> 99999 And _discount.DiscountId <> 88888 Then
                    ' Each discount is revalidated against the current order before DiscountLookup
                    ' computes its amount. One that fails keeps the zero amount set by the reset
                    ' loop and adds nothing.
                    If DiscountValidateSelected(_discount.DiscountId, True, False) Then
                        DiscountLookup(_discount.CurrentDiscountGuid, order)
                        order.Discount += _discount.CurrentDiscountAmount
                    End If
                ElseIf _discount.DiscountId = 99999 Then
                    DiscountLookup(_discount.CurrentDiscountGuid, order)
                    order.Discount += _discount.CurrentDiscountAmount
                End If

            Next

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sums PreTaxDiscountAmount over every item on every guest check, with no filter on item
    ''' status, and returns 0 when there are no items.
    ''' </summary>
    Private Function DiscountOneTimePercentageTotal() As Double
        Try
            Dim _amount As Double
            For Each _guestCheck In GuestCheckList
                For Each _item In _guestCheck.OrderItems
                    _amount += _item.PreTaxDiscountAmount
                Next
            Next
            Return _amount

        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Rescales the order's tax to a discounted ex-VAT base and returns the difference. Worked
    ''' example: Subtotal 120 and TaxTotal 20 give an ex-VAT subtotal of 100 and a ratio of 0.2. A
    ''' discount of 10 gives (100 - 10) * 0.2 = 18 of tax, so 20 - 18 = 2 is returned.
    ''' </summary>
    Private Function GetOrderVatTaxAdjustment(discountAmount As Double) As Double
        Try
            ' Calculate if change is needed for order subtotal tax amount for U.K. VAT based
            Dim _orderSubtotalExVat As Double = CurrentOrderInfo.Subtotal.Value - CurrentOrderInfo.TaxTotal.Value
            Dim _taxPercentageAmount As Double = CurrentOrderInfo.TaxTotal.Value / _orderSubtotalExVat
            Dim _exVatDiscountTotal As Double = (_orderSubtotalExVat - discountAmount) * _taxPercentageAmount

            Return CurrentOrderInfo.TaxTotal.Value - _exVatDiscountTotal

        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0.0
        End Try
    End Function

    Private Function GetVatTaxAdjustmentFromAmount(amount As Double, taxRate As Double) As Double
        Try
            If VatTax AndAlso amount > 0 Then
                ' Worked example: amount 12 and taxRate 20 give 12 * (20 / 120) = 2.
                ' Returns zero when VatTax is off or the amount is zero or negative.
                Return amount * (taxRate / (100.0 + taxRate))
            Else
                Return 0.0
            End If

        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Adds up the value of every non-removed item flagged ExcludeFromDiscounts, including its
    ''' modifiers, across all guest checks. Worked example: Qty 2, PriceEach 5 and one modifier
    ''' priced 1 give 2 * 5 + 2 * 1 = 12.
    ''' </summary>
    Private Function GetExcludeFromDiscountSubtotal() As Double
        Try
            Dim _amount As Double = 0
            For Each _guestCheck In GuestCheckList
                For Each _item In _guestCheck.OrderItems

                    If _item.ItemStatusID <> LormeTia.Enums.eItemStatusID.RemoveItem Then
                        If _item.ExcludeFromDiscounts = True Then
                            _amount += (_item.Qty * _item.PriceEach)

                            'Get any excluded modifiers
                            For Each _modifier In _item.Modifiers
                                ' Each modifier price is multiplied by the parent item's Qty, so
                                ' modifiers scale with the item count.
                                _amount += (_item.Qty * _modifier.PriceEach)
                            Next
                        End If
                    End If
                Next
            Next
            Return _amount

        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Finds the current discount by guid in the backing field, then passes the guid together with
    ''' each DiscountAssignments entry for that discount's DiscountId to DiscountFindOnCurrentOrder.
    ''' Any exception is logged and the remaining assignments are skipped.
    ''' </summary>
    Private Sub DiscountMenuAssignment(currentDiscountGuid As String)
        Try


            Dim _currentDiscount As Discount = _DiscountsCurrentList.Where(Function(x) x.CurrentDiscountGuid = currentDiscountGuid).FirstOrDefault

            Dim discountAssignments = Dataservice.DiscountAssignments.Where(Function(x) x.DiscountId = _currentDiscount.DiscountId)

            If Not discountAssignments Is Nothing AndAlso discountAssignments.Count > 0 Then

                For Each _assignment In discountAssignments
                    DiscountFindOnCurrentOrder(currentDiscountGuid, _assignment)
                Next

            End If

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Sub

End Class
End Namespace
