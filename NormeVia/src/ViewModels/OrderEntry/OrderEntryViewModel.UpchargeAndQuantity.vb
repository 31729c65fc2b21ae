' Holds the bindable state of the order-entry screen: retail search, the selected ticket line,
' quantity and discount entry, six upcharge slots, guest and menu category, tax, split and manual
' credit payment fields. Each property keeps a private backing field. Its setter returns early
' when the incoming value equals the stored one. Otherwise it stores the value and raises one
' change notification, so views refresh only on real changes. Two setters also set derived display
' properties before they notify. Three helpers read Dataservice: one strips tax from an amount,
' one prices a regular item through a price rule, and one answers a retail check for a menu item.
Imports NormeVia.ViewModels.Base
Imports DalneTra
Imports LormeTia
Imports SettingsHelpers


Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

    Public Property ModifierGroupsHeaderRegularItemName As String
        Get
            Return _ModifierGroupsHeaderRegularItemName
        End Get
        Set(value As String)
            ' This guard, repeated in every string setter below, compares ordinally, so the match
            ' is case-sensitive: changing "fries" to "Fries" raises a notification. Nothing and ""
            ' also count as different, so swapping one for the other notifies too.
            If String.Equals(_ModifierGroupsHeaderRegularItemName, value, StringComparison.Ordinal) Then
                Return
            End If
            _ModifierGroupsHeaderRegularItemName = value
            ' The event argument comes from KnownPropertyChangedArgs rather than a literal name
            ' string, so the names used by most setters here live in one shared place.
            OnPropertyChanged(KnownPropertyChangedArgs.ModifierGroupsHeaderRegularItemName)
        End Set
    End Property

    Public Property PriceChangeItemName As String
        Get
            Return _PriceChangeItemName
        End Get
        Set(value As String)
            If String.Equals(_PriceChangeItemName, value, StringComparison.Ordinal) Then
                Return
            End If
            _PriceChangeItemName = value
            OnPropertyChanged(KnownPropertyChangedArgs.PriceChangeItemName)
        End Set
    End Property

    Public Property PriceChangeText As String
        Get
            Return _PriceChangeText
        End Get
        Set(value As String)
            If String.Equals(_PriceChangeText, value, StringComparison.Ordinal) Then
                Return
            End If
            _PriceChangeText = value
            OnPropertyChanged(KnownPropertyChangedArgs.PriceChangeText)
        End Set
    End Property

    ''' <summary>
    ''' RetailSearchFilterText and RetailSearchFilter use separate backing fields. Setting either
    ''' one leaves the other untouched, so code that needs both in step must assign both.
    ''' </summary>
    Public Property RetailSearchFilterText As String
        Get
            Return _RetailSearchFilterText
        End Get
        Set(value As String)
            If String.Equals(_RetailSearchFilterText, value, StringComparison.Ordinal) Then
                Return
            End If
            _RetailSearchFilterText = value
            OnPropertyChanged(KnownPropertyChangedArgs.RetailSearchFilterText)
        End Set
    End Property

    Public Property RetailLastBarcodeScanned As String
        Get
            Return _RetailLastBarcodeScanned
        End Get
        Set(value As String)
            If String.Equals(_RetailLastBarcodeScanned, value, StringComparison.Ordinal) Then
                Return
            End If
            _RetailLastBarcodeScanned = value
            OnPropertyChanged(KnownPropertyChangedArgs.RetailLastBarcodeScanned)
        End Set
    End Property

    ''' <summary>
    ''' The four retail search flags (name, PLU, SKU, favorites) are independent Booleans. No setter
    ''' clears the others, so any rule that only one may be selected must be enforced by whoever
    ''' assigns them.
    ''' </summary>
    Public Property RetailSearchByNameSelected As Boolean
        Get
            Return _RetailSearchByNameSelected
        End Get
        Set(value As Boolean)
            If _RetailSearchByNameSelected = value Then
                Return
            End If
            _RetailSearchByNameSelected = value
            OnPropertyChanged(KnownPropertyChangedArgs.RetailSearchByNameSelected)
        End Set
    End Property

    Public Property RetailSearchByPLUSelected As Boolean
        Get
            Return _RetailSearchByPLUSelected
        End Get
        Set(value As Boolean)
            If _RetailSearchByPLUSelected = value Then
                Return
            End If
            _RetailSearchByPLUSelected = value
            OnPropertyChanged(KnownPropertyChangedArgs.RetailSearchByPLUSelected)
        End Set
    End Property

    Public Property RetailSearchBySKUSelected As Boolean
        Get
            Return _RetailSearchBySKUSelected
        End Get
        Set(value As Boolean)
            If _RetailSearchBySKUSelected = value Then
                Return
            End If
            _RetailSearchBySKUSelected = value
            OnPropertyChanged(KnownPropertyChangedArgs.RetailSearchBySKUSelected)
        End Set
    End Property

    Public Property RetailShowFavoritesSelected As Boolean
        Get
            Return _RetailShowFavoritesSelected
        End Get
        Set(value As Boolean)
            If _RetailShowFavoritesSelected = value Then
                Return
            End If
            _RetailShowFavoritesSelected = value
            OnPropertyChanged(KnownPropertyChangedArgs.RetailShowFavoritesSelected)
        End Set
    End Property

    Public Property RetailSearchFilter As String
        Get
            Return _RetailSearchFilter
        End Get
        Set(value As String)
            If String.Equals(_RetailSearchFilter, value, StringComparison.Ordinal) Then
                Return
            End If
            _RetailSearchFilter = value
            OnPropertyChanged(KnownPropertyChangedArgs.RetailSearchFilter)
        End Set
    End Property

    ''' <summary>
    ''' Object.Equals treats two Nothing values, or the same instance, as equal. Reassigning the
    ''' same TicketDetail after changing its fields therefore raises nothing, and other instances
    ''' are compared by TicketDetail's own Equals.
    ''' </summary>
    Public Property SelectedOrderItem As LormeTia.TicketDetail
        Get
            Return _SelectedOrderItem
        End Get
        Set(value As LormeTia.TicketDetail)
            If Object.Equals(_SelectedOrderItem, value) Then
                Return
            End If
            _SelectedOrderItem = value
            OnPropertyChanged(KnownPropertyChangedArgs.SelectedOrderItem)
        End Set
    End Property

    ''' <summary>
    ''' The fixed and percent discount amounts are kept as the raw text given. No parsing or range
    ''' check happens in these setters, so an empty or non-numeric string is stored as is.
    ''' </summary>
    Public Property ChangeQuantityLineItemDiscountAmountFixed As String
        Get
            Return _ChangeQuantityLineItemDiscountAmountFixed
        End Get
        Set(value As String)
            If String.Equals(_ChangeQuantityLineItemDiscountAmountFixed, value, StringComparison.Ordinal) Then
                Return
            End If
            _ChangeQuantityLineItemDiscountAmountFixed = value
            OnPropertyChanged(KnownPropertyChangedArgs.ChangeQuantityLineItemDiscountAmountFixed)
        End Set
    End Property

    Public Property ChangeQuantityLineItemDiscountAmountPercent As String
        Get
            Return _ChangeQuantityLineItemDiscountAmountPercent
        End Get
        Set(value As String)
            If String.Equals(_ChangeQuantityLineItemDiscountAmountPercent, value, StringComparison.Ordinal) Then
                Return
            End If
            _ChangeQuantityLineItemDiscountAmountPercent = value
            OnPropertyChanged(KnownPropertyChangedArgs.ChangeQuantityLineItemDiscountAmountPercent)
        End Set
    End Property

    ''' <summary>
    ''' The error flag is a separate property. Nothing in these setters sets it from the amount
    ''' texts, so it changes only when assigned directly.
    ''' </summary>
    Public Property ChangeQuantityLineItemDiscountAmountError As Boolean
        Get
            Return _ChangeQuantityLineItemDiscountAmountError
        End Get
        Set(value As Boolean)
            If _ChangeQuantityLineItemDiscountAmountError = value Then
                Return
            End If
            _ChangeQuantityLineItemDiscountAmountError = value
            OnPropertyChanged(KnownPropertyChangedArgs.ChangeQuantityLineItemDiscountAmountError)
        End Set
    End Property

    ''' <summary>
    ''' The discount type is a plain Integer with no range check here, so any value is stored and
    ''' notified.
    ''' </summary>
    Public Property ChangeQuantityLineItemDiscountType As Integer
        Get
            Return _ChangeQuantityLineItemDiscountType
        End Get
        Set(value As Integer)
            If _ChangeQuantityLineItemDiscountType = value Then
                Return
            End If
            _ChangeQuantityLineItemDiscountType = value
            OnPropertyChanged(KnownPropertyChangedArgs.ChangeQuantityLineItemDiscountType)
        End Set
    End Property

    Public Property ChangeQuantityOriginalQty As Double
        Get
            Return _ChangeQuantityOriginalQty
        End Get
        Set(value As Double)
            ' Double values compare with =, so NaN never equals itself and assigning NaN raises a
            ' notification every time, even when NaN is already stored. Values that differ only by
            ' rounding, such as 0.1 + 0.2 and 0.3, also count as a change.
            If _ChangeQuantityOriginalQty = value Then
                Return
            End If
            _ChangeQuantityOriginalQty = value
            OnPropertyChanged(KnownPropertyChangedArgs.ChangeQuantityOriginalQty)
        End Set
    End Property

    Public Property ChangeQuantityGuestEnabled As Boolean
        Get
            Return _ChangeQuantityGuestEnabled
        End Get
        Set(value As Boolean)
            If _ChangeQuantityGuestEnabled = value Then
                Return
            End If
            _ChangeQuantityGuestEnabled = value
            OnPropertyChanged(KnownPropertyChangedArgs.ChangeQuantityGuestEnabled)
        End Set
    End Property

    ''' <summary>
    ''' Six numbered upcharge slots follow, each a Text and Selected pair. Selecting one slot does
    ''' not deselect any other, so several can be selected at once unless the caller prevents it.
    ''' </summary>
    Public Property Upcharge1Text As String
        Get
            Return _Upcharge1Text
        End Get
        Set(value As String)
            If String.Equals(_Upcharge1Text, value, StringComparison.Ordinal) Then
                Return
            End If
            _Upcharge1Text = value
            OnPropertyChanged(KnownPropertyChangedArgs.Upcharge1Text)
        End Set
    End Property

    Public Property Upcharge1Selected As Boolean
        Get
            Return _Upcharge1Selected
        End Get
        Set(value As Boolean)
            If _Upcharge1Selected = value Then
                Return
            End If
            _Upcharge1Selected = value
            OnPropertyChanged(KnownPropertyChangedArgs.Upcharge1Selected)
        End Set
    End Property

    Public Property Upcharge2Text As String
        Get
            Return _Upcharge2Text
        End Get
        Set(value As String)
            If String.Equals(_Upcharge2Text, value, StringComparison.Ordinal) Then
                Return
            End If
            _Upcharge2Text = value
            OnPropertyChanged(KnownPropertyChangedArgs.Upcharge2Text)
        End Set
    End Property

    Public Property Upcharge2Selected As Boolean
        Get
            Return _Upcharge2Selected
        End Get
        Set(value As Boolean)
            If _Upcharge2Selected = value Then
                Return
            End If
            _Upcharge2Selected = value
            OnPropertyChanged(KnownPropertyChangedArgs.Upcharge2Selected)
        End Set
    End Property

    Public Property Upcharge3Text As String
        Get
            Return _Upcharge3Text
        End Get
        Set(value As String)
            If String.Equals(_Upcharge3Text, value, StringComparison.Ordinal) Then
                Return
            End If
            _Upcharge3Text = value
            OnPropertyChanged(KnownPropertyChangedArgs.Upcharge3Text)
        End Set
    End Property

    Public Property Upcharge3Selected As Boolean
        Get
            Return _Upcharge3Selected
        End Get
        Set(value As Boolean)
            If _Upcharge3Selected = value Then
                Return
            End If
            _Upcharge3Selected = value
            OnPropertyChanged(KnownPropertyChangedArgs.Upcharge3Selected)
        End Set
    End Property

    Public Property Upcharge4Text As String
        Get
            Return _Upcharge4Text
        End Get
        Set(value As String)
            If String.Equals(_Upcharge4Text, value, StringComparison.Ordinal) Then
                Return
            End If
            _Upcharge4Text = value
            OnPropertyChanged(KnownPropertyChangedArgs.Upcharge4Text)
        End Set
    End Property

    Public Property Upcharge4Selected As Boolean
        Get
            Return _Upcharge4Selected
        End Get
        Set(value As Boolean)
            If _Upcharge4Selected = value Then
                Return
            End If
            _Upcharge4Selected = value
            OnPropertyChanged(KnownPropertyChangedArgs.Upcharge4Selected)
        End Set
    End Property

    Public Property Upcharge5Text As String
        Get
            Return _Upcharge5Text
        End Get
        Set(value As String)
            If String.Equals(_Upcharge5Text, value, StringComparison.Ordinal) Then
                Return
            End If
            _Upcharge5Text = value
            OnPropertyChanged(KnownPropertyChangedArgs.Upcharge5Text)
        End Set
    End Property

    Public Property Upcharge5Selected As Boolean
        Get
            Return _Upcharge5Selected
        End Get
        Set(value As Boolean)
            If _Upcharge5Selected = value Then
                Return
            End If
            _Upcharge5Selected = value
            OnPropertyChanged(KnownPropertyChangedArgs.Upcharge5Selected)
        End Set
    End Property

    Public Property Upcharge6Text As String
        Get
            Return _Upcharge6Text
        End Get
        Set(value As String)
            If String.Equals(_Upcharge6Text, value, StringComparison.Ordinal) Then
                Return
            End If
            _Upcharge6Text = value
            OnPropertyChanged(KnownPropertyChangedArgs.Upcharge6Text)
        End Set
    End Property

    Public Property Upcharge6Selected As Boolean
        Get
            Return _Upcharge6Selected
        End Get
        Set(value As Boolean)
            If _Upcharge6Selected = value Then
                Return
            End If
            _Upcharge6Selected = value
            OnPropertyChanged(KnownPropertyChangedArgs.Upcharge6Selected)
        End Set
    End Property

    Public Property CurrentGuestText As String
        Get
            Return _CurrentGuestText
        End Get
        Set(value As String)
            If String.Equals(_CurrentGuestText, value, StringComparison.Ordinal) Then
                Return
            End If
            _CurrentGuestText = value
            OnPropertyChanged(KnownPropertyChangedArgs.CurrentGuestText)
        End Set
    End Property

    ''' <summary>
    ''' The category id and name are stored separately. Setting the id does not look up or update
    ''' the name, so a caller must assign both to keep them consistent.
    ''' </summary>
    Public Property SelectedMenuCategoryId As Integer
        Get
            Return _SelectedMenuCategoryId
        End Get
        Set(value As Integer)
            If _SelectedMenuCategoryId = value Then
                Return
            End If
            _SelectedMenuCategoryId = value
            OnPropertyChanged(KnownPropertyChangedArgs.SelectedMenuCategoryId)
        End Set
    End Property

    Public Property SelectedMenuCategoryName As String
        Get
            Return _SelectedMenuCategoryName
        End Get
        Set(value As String)
            If String.Equals(_SelectedMenuCategoryName, value, StringComparison.Ordinal) Then
                Return
            End If
            _SelectedMenuCategoryName = value
            OnPropertyChanged(KnownPropertyChangedArgs.SelectedMenuCategoryName)
        End Set
    End Property

    Public Property OrderTax As Double
        Get
            Return _OrderTax
        End Get
        Set(value As Double)
            If _OrderTax = value Then
                Return
            End If
            _OrderTax = value
            OnPropertyChanged(KnownPropertyChangedArgs.OrderTax)
        End Set
    End Property

    ''' <summary>
    ''' CurrentOrderInfo uses the same Object.Equals guard as SelectedOrderItem. Replacing it with a
    ''' different Ticket notifies, but editing the current one in place does not.
    ''' </summary>
    Public Property CurrentOrderInfo As LormeTia.Ticket
        Get
            Return _CurrentOrderInfo
        End Get
        Set(value As LormeTia.Ticket)
            If Object.Equals(_CurrentOrderInfo, value) Then
                Return
            End If
            _CurrentOrderInfo = value
            OnPropertyChanged(KnownPropertyChangedArgs.CurrentOrderInfo)
        End Set
    End Property

    ''' <summary>
    ''' No lower bound is applied, so 0 or a negative count is stored as given.
    ''' </summary>
    Public Property SplitEvenOrderCount As Integer
        Get
            Return _SplitEvenOrderCount
        End Get
        Set(value As Integer)
            If _SplitEvenOrderCount = value Then
                Return
            End If
            _SplitEvenOrderCount = value
            OnPropertyChanged(KnownPropertyChangedArgs.SplitEvenOrderCount)
        End Set
    End Property

    Public Property ManualCreditCardType As Integer
        Get
            Return _ManualCreditCardType
        End Get
        Set(value As Integer)
            If _ManualCreditCardType = value Then
                Return
            End If
            _ManualCreditCardType = value
            OnPropertyChanged(KnownPropertyChangedArgs.ManualCreditCardType)
        End Set
    End Property

    ''' <summary>
    ''' The auth code is held as an Integer, so any leading zeros in the entered code are not kept:
    ''' 012345 is stored as 12345.
    ''' </summary>
    Public Property ManualCreditAuthCode As Integer
        Get
            Return _ManualCreditAuthCode
        End Get
        Set(value As Integer)
            If _ManualCreditAuthCode = value Then
                Return
            End If
            _ManualCreditAuthCode = value
            OnPropertyChanged(KnownPropertyChangedArgs.ManualCreditAuthCode)
        End Set
    End Property

    ''' <summary>
    ''' Gratuity and total are independent fields. Setting the gratuity does not recompute
    ''' ManualCreditTotal.
    ''' </summary>
    Public Property ManualCreditGratuity As Double
        Get
            Return _ManualCreditGratuity
        End Get
        Set(value As Double)
            If _ManualCreditGratuity = value Then
                Return
            End If
            _ManualCreditGratuity = value
            OnPropertyChanged(KnownPropertyChangedArgs.ManualCreditGratuity)
        End Set
    End Property

    Public Property ManualCreditTotal As Double
        Get
            Return _ManualCreditTotal
        End Get
        Set(value As Double)
            If _ManualCreditTotal = value Then
                Return
            End If
            _ManualCreditTotal = value
            OnPropertyChanged(KnownPropertyChangedArgs.ManualCreditTotal)
        End Set
    End Property

    ''' <summary>
    ''' The four preset texts are plain labels. Nothing here links them to ManualCreditGratuity or
    ''' ManualCreditTotal.
    ''' </summary>
    Public Property ManualCreditPreset1Text As String
        Get
            Return _ManualCreditPreset1Text
        End Get
        Set(value As String)
            If String.Equals(_ManualCreditPreset1Text, value, StringComparison.Ordinal) Then
                Return
            End If
            _ManualCreditPreset1Text = value
            OnPropertyChanged(KnownPropertyChangedArgs.ManualCreditPreset1Text)
        End Set
    End Property

    Public Property ManualCreditPreset2Text As String
        Get
            Return _ManualCreditPreset2Text
        End Get
        Set(value As String)
            If String.Equals(_ManualCreditPreset2Text, value, StringComparison.Ordinal) Then
                Return
            End If
            _ManualCreditPreset2Text = value
            OnPropertyChanged(KnownPropertyChangedArgs.ManualCreditPreset2Text)
        End Set
    End Property

    Public Property ManualCreditPreset3Text As String
        Get
            Return _ManualCreditPreset3Text
        End Get
        Set(value As String)
            If String.Equals(_ManualCreditPreset3Text, value, StringComparison.Ordinal) Then
                Return
            End If
            _ManualCreditPreset3Text = value
            OnPropertyChanged(KnownPropertyChangedArgs.ManualCreditPreset3Text)
        End Set
    End Property

    Public Property ManualCreditPreset4Text As String
        Get
            Return _ManualCreditPreset4Text
        End Get
        Set(value As String)
            If String.Equals(_ManualCreditPreset4Text, value, StringComparison.Ordinal) Then
                Return
            End If
            _ManualCreditPreset4Text = value
            OnPropertyChanged(KnownPropertyChangedArgs.ManualCreditPreset4Text)
        End Set
    End Property

    Public Property EventPricingText As String
        Get
            Return _EventPricingText
        End Get
        Set(value As String)
            If String.Equals(_EventPricingText, value, StringComparison.Ordinal) Then
                Return
            End If
            _EventPricingText = value
            OnPropertyChanged(KnownPropertyChangedArgs.EventPricingText)
        End Set
    End Property

    ''' <summary>
    ''' Unlike most setters in this class, this one raises its notification with a literal property
    ''' name, so renaming the property requires updating that string as well.
    ''' </summary>
    Public Property LineItemDiscountMethod As Integer
        Get
            Return _lineItemDiscountMethod
        End Get
        Set(value As Integer)
            If _lineItemDiscountMethod = value Then
                Return
            End If
            _lineItemDiscountMethod = value
            ' Method 0 selects the amount prompt, and any other value, not only 1, selects the
            ' percentage prompt. The header is assigned before the method's own notification, so a
            ' listener for LineItemDiscountMethod already sees the matching header.
            LineItemDiscountNumberPadHeader = If(value = 0, TT_ENTERTHEAMOUNT, TT_ENTERTHEPERCENTAGE)
            MyBase.OnPropertyChanged("LineItemDiscountMethod")
        End Set
    End Property

    Public Property PrintReceiptButtonValue As Boolean
        Get
            Return _printReceiptButtonValue
        End Get
        Set(value As Boolean)
            If _printReceiptButtonValue = value Then
                Return
            End If
            _printReceiptButtonValue = value
            ' Both derived values follow the flag: True gives a White fill and the print caption,
            ' False gives Gainsboro and the no-receipt caption. They are assigned only when the
            ' flag actually changes.
            PrintReceiptButtonPathFill = If(value, "White", "Gainsboro")
            PrintReceiptButtonText = If(value, TT_PRINT, TT_NORECEIPT)
            MyBase.OnPropertyChanged("PrintReceiptButtonValue")
        End Set
    End Property

    ''' <summary>
    ''' Removes tax from a tax-inclusive amount by dividing by 1 plus the combined rate. For
    ''' example, if the three tax values of the matching row sum to 0.08, then 10.80 / 1.08 = 10.00.
    ''' </summary>
    Public Function CalculateAmountBeforeTax(amountWithTax As Double, taxRateId As Integer) As Double
        Dim result As Double
        Try
            ' Several Tax rows may carry the same TaxRateId. Only the first row's Tax1Value +
            ' Tax2Value + Tax3Value is used, and the rest are ignored.
            Dim taxes As IEnumerable(Of Tax) = Dataservice.Taxes.Where(Function(x) x.TaxRateId = taxRateId)
            Dim taxRate As Double? = taxes.Select(Function(x) x.Tax1Value + x.Tax2Value + x.Tax3Value).FirstOrDefault()
            ' If the lookup yields Nothing, .Value throws, and the Catch logs the error and
            ' rethrows. If it yields 0, the divisor is 1 and the amount comes back unchanged.
            Dim divisor As Double = 1 + taxRate.Value
            result = amountWithTax / divisor
        Catch ex As Exception
            ' The log entry names the method and a source location, and the bare Throw then
            ' rethrows the same exception with its original stack trace.
            ErrorLog.WriteErrorLog(ex, "CalculateAmountBeforeTax", "C:\Users\PosUser\Desktop\Zenvinia\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.Recall.vb", 149)
            Throw
        End Try
        ' An exception is logged and then passed on to the caller, so no made-up amount is
        ' returned.
        Return result
    End Function

    ''' <summary>
    ''' Returns the price a regular item should sell at under the given price rule. The rule either
    ''' replaces the item's price outright or takes a percentage off it. A missing item price is
    ''' read as 0 through GetValueOrDefault.
    ''' </summary>
    Private Function GetRegularItemPriceFromPriceRule(item As RegularMenu, priceRuleId As Integer) As Double
        Try
            ' FirstOrDefault yields Nothing when no rule has this id, and the item then keeps its
            ' own price.
            Dim priceRule As PriceRule = Dataservice.PriceRules.Where(Function(x) x.Id = priceRuleId).FirstOrDefault()
            If priceRule Is Nothing Then
                Return item.Price.GetValueOrDefault()
            End If
            ' PriceMethod 0 means the rule's Price is the selling price itself, whatever the item
            ' normally costs.
            If priceRule.PriceMethod = 0 Then
                Return priceRule.Price
            End If
            ' Any other PriceMethod treats the rule's Price as a percent off. With an item price
            ' of 12.00 and a rule Price of 25, the result is 12.00 - 12.00 * 25 * 0.01 = 9.00. A
            ' rule Price above 100 gives a negative result, since no floor is applied.
            Return item.Price.GetValueOrDefault() - item.Price.GetValueOrDefault() * priceRule.Price * 0.01
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetRegularItemPriceFromPriceRule", "C:\Users\PosUser\Desktop\Zenvinia\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.RegularMenuItems.vb", 52)
            ' Any other failure is logged and comes back as a price of 0, not as an exception.
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns False for every regularItemId, and the Catch returns False as well. Callers
    ''' therefore always take the non-retail path.
    ''' </summary>
    Private Function MenuItemIsRetail(regularItemId As Integer) As Boolean
        Try
            Return False
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "MenuItemIsRetail", "C:\Users\PosUser\Desktop\Zenvinia\.Net Projects\PosViewModelsShared\ViewModels\OrderEntry\OrderEntryViewModel.RegularMenuModifiers.vb", 196)
            Return False
        End Try
    End Function

End Class
End Namespace
