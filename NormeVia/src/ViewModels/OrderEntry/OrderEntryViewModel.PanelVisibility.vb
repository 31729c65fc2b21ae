' Holds the order-entry screen's show/hide switches as Boolean properties for a bound view to
' read, plus small data classes used inside the view model. Each property reads its own private
' Boolean field. Its setter writes the field and calls the inherited OnPropertyChanged with the
' property's name only when the new value differs, so a binding refreshes only on a real change.
' No property reads or writes another, so flags can be set in any order and no combination is
' checked here. The nested classes have only auto-implemented properties and no logic.
Imports System.Collections.ObjectModel
Imports NormeVia.ViewModels.Base

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel
#Region "Private Visible"


#End Region
#Region "Visible Properties"
    ''' <summary>
    ''' Shares no state with SplitByItemVisible below. Setting both to True leaves both True,
    ''' because neither setter clears the other.
    ''' </summary>
    Public Property SplitByGuestVisible As Boolean
        Get
            Return _SplitByGuestVisible
        End Get
        Set(ByVal value As Boolean)
            ' The inequality check makes a repeated assignment silent: setting True when the flag
            ' is already True writes nothing and raises no PropertyChanged. It also stops a
            ' two-way binding that writes the value back from triggering a second notification.
            ' Every setter in this file uses the same guard.
            If _SplitByGuestVisible <> value Then
                ' The field is written before the notification, so a listener that reads the
                ' property inside its handler already sees the new value.
                _SplitByGuestVisible = value
                ' NameOf gives the text "SplitByGuestVisible" at compile time, so renaming the
                ' property keeps the notification name matching it. A typed string literal would
                ' keep the old name, and the view would stop updating.
                OnPropertyChanged(NameOf(SplitByGuestVisible))
            End If
        End Set
    End Property
    Public Property SplitByItemVisible As Boolean
        Get
            Return _SplitByItemVisible
        End Get
        Set(ByVal value As Boolean)
            If _SplitByItemVisible <> value Then
                _SplitByItemVisible = value
                OnPropertyChanged(NameOf(SplitByItemVisible))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Independent of GuestCountChangeVisible. Hiding the guest-count panel through that property
    ''' does not reset this flag, so the error stays shown until this is also set to False.
    ''' </summary>
    Public Property GuestCountChangeErrorVisible As Boolean
        Get
            Return _GuestCountChangeErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _GuestCountChangeErrorVisible <> value Then
                _GuestCountChangeErrorVisible = value
                OnPropertyChanged(NameOf(GuestCountChangeErrorVisible))
            End If
        End Set
    End Property
    Public Property GuestCountChangeVisible As Boolean
        Get
            Return _GuestCountChangeVisible
        End Get
        Set(ByVal value As Boolean)
            If _GuestCountChangeVisible <> value Then
                _GuestCountChangeVisible = value
                OnPropertyChanged(NameOf(GuestCountChangeVisible))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Like the bar button flags below, this has no link to BarMenuVisible. Hiding the bar menu
    ''' does not change it.
    ''' </summary>
    Public Property NewBarTabVisible As Boolean
        Get
            Return _NewBarTabVisible
        End Get
        Set(ByVal value As Boolean)
            If _NewBarTabVisible <> value Then
                _NewBarTabVisible = value
                OnPropertyChanged(NameOf(NewBarTabVisible))
            End If
        End Set
    End Property
    ''' <summary>
    ''' The five Bar...ButtonVisible properties from here through BarStartTabButtonVisible each
    ''' control one button alone. Showing one does not hide or show the others.
    ''' </summary>
    Public Property BarShortcutsButtonVisible As Boolean
        Get
            Return _BarShortcutsButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _BarShortcutsButtonVisible <> value Then
                _BarShortcutsButtonVisible = value
                OnPropertyChanged(NameOf(BarShortcutsButtonVisible))
            End If
        End Set
    End Property
    Public Property BarRecipesButtonVisible As Boolean
        Get
            Return _BarRecipesButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _BarRecipesButtonVisible <> value Then
                _BarRecipesButtonVisible = value
                OnPropertyChanged(NameOf(BarRecipesButtonVisible))
            End If
        End Set
    End Property
    Public Property BarAddRoundButtonVisible As Boolean
        Get
            Return _BarAddRoundButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _BarAddRoundButtonVisible <> value Then
                _BarAddRoundButtonVisible = value
                OnPropertyChanged(NameOf(BarAddRoundButtonVisible))
            End If
        End Set
    End Property
    Public Property BarOpenTabsButtonVisible As Boolean
        Get
            Return _BarOpenTabsButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _BarOpenTabsButtonVisible <> value Then
                _BarOpenTabsButtonVisible = value
                OnPropertyChanged(NameOf(BarOpenTabsButtonVisible))
            End If
        End Set
    End Property
    Public Property BarStartTabButtonVisible As Boolean
        Get
            Return _BarStartTabButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _BarStartTabButtonVisible <> value Then
                _BarStartTabButtonVisible = value
                OnPropertyChanged(NameOf(BarStartTabButtonVisible))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Separate from BarModifiersVisible. For example, setting BarModifiersVisible to False while
    ''' this is True leaves this reading True.
    ''' </summary>
    Public Property BarModifiersZoomVisible As Boolean
        Get
            Return _BarModifiersZoomVisible
        End Get
        Set(ByVal value As Boolean)
            If _BarModifiersZoomVisible <> value Then
                _BarModifiersZoomVisible = value
                OnPropertyChanged(NameOf(BarModifiersZoomVisible))
            End If
        End Set
    End Property
    Public Property BarModifiersVisible As Boolean
        Get
            Return _BarModifiersVisible
        End Get
        Set(ByVal value As Boolean)
            If _BarModifiersVisible <> value Then
                _BarModifiersVisible = value
                OnPropertyChanged(NameOf(BarModifiersVisible))
            End If
        End Set
    End Property

    ''' <summary>
    ''' A plain independent flag. Assigning it raises at most one PropertyChanged event, and only
    ''' for this name.
    ''' </summary>
    Public Property TransferVisible As Boolean
        Get
            Return _TransferVisible
        End Get
        Set(ByVal value As Boolean)
            If _TransferVisible <> value Then
                _TransferVisible = value
                OnPropertyChanged(NameOf(TransferVisible))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Independent of DiscountErrorVisible and DiscountsVisible below. Each of the three discount
    ''' flags has its own field and notification, so closing the discounts panel leaves either error
    ''' flag as it was.
    ''' </summary>
    Public Property DiscountSelectedErrorVisible As Boolean
        Get
            Return _DiscountSelectedErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _DiscountSelectedErrorVisible <> value Then
                _DiscountSelectedErrorVisible = value
                OnPropertyChanged(NameOf(DiscountSelectedErrorVisible))
            End If
        End Set
    End Property
    Public Property DiscountErrorVisible As Boolean
        Get
            Return _DiscountErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _DiscountErrorVisible <> value Then
                _DiscountErrorVisible = value
                OnPropertyChanged(NameOf(DiscountErrorVisible))
            End If
        End Set
    End Property
    Public Property DiscountsVisible As Boolean
        Get
            Return _DiscountsVisible
        End Get
        Set(ByVal value As Boolean)
            If _DiscountsVisible <> value Then
                _DiscountsVisible = value
                OnPropertyChanged(NameOf(DiscountsVisible))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Paired with PriceChangeVisible only by name. Setting PriceChangeVisible to False does not
    ''' clear this error flag.
    ''' </summary>
    Public Property PriceChangeErrorVisible As Boolean
        Get
            Return _PriceChangeErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _PriceChangeErrorVisible <> value Then
                _PriceChangeErrorVisible = value
                OnPropertyChanged(NameOf(PriceChangeErrorVisible))
            End If
        End Set
    End Property
    Public Property PriceChangeVisible As Boolean
        Get
            Return _PriceChangeVisible
        End Get
        Set(ByVal value As Boolean)
            If _PriceChangeVisible <> value Then
                _PriceChangeVisible = value
                OnPropertyChanged(NameOf(PriceChangeVisible))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Separate from RetailVisible. Setting RetailVisible to False leaves both this flag and
    ''' RetailNumberButtonsVisible unchanged.
    ''' </summary>
    Public Property RetailLetterButtonsVisible As Boolean
        Get
            Return _RetailLetterButtonsVisible
        End Get
        Set(ByVal value As Boolean)
            If _RetailLetterButtonsVisible <> value Then
                _RetailLetterButtonsVisible = value
                OnPropertyChanged(NameOf(RetailLetterButtonsVisible))
            End If
        End Set
    End Property
    Public Property RetailNumberButtonsVisible As Boolean
        Get
            Return _RetailNumberButtonsVisible
        End Get
        Set(ByVal value As Boolean)
            If _RetailNumberButtonsVisible <> value Then
                _RetailNumberButtonsVisible = value
                OnPropertyChanged(NameOf(RetailNumberButtonsVisible))
            End If
        End Set
    End Property
    Public Property RetailVisible As Boolean
        Get
            Return _RetailVisible
        End Get
        Set(ByVal value As Boolean)
            If _RetailVisible <> value Then
                _RetailVisible = value
                OnPropertyChanged(NameOf(RetailVisible))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not tied to ChangeQuantityHoldItemUndoVisible. Showing this flag does not show the undo
    ''' flag, and hiding it does not hide the undo flag.
    ''' </summary>
    Public Property ChangeQuantityHoldItemVisible As Boolean
        Get
            Return _ChangeQuantityHoldItemVisible
        End Get
        Set(ByVal value As Boolean)
            If _ChangeQuantityHoldItemVisible <> value Then
                _ChangeQuantityHoldItemVisible = value
                OnPropertyChanged(NameOf(ChangeQuantityHoldItemVisible))
            End If
        End Set
    End Property
    Public Property ChangeQuantityHoldItemUndoVisible As Boolean
        Get
            Return _ChangeQuantityHoldItemUndoVisible
        End Get
        Set(ByVal value As Boolean)
            If _ChangeQuantityHoldItemUndoVisible <> value Then
                _ChangeQuantityHoldItemUndoVisible = value
                OnPropertyChanged(NameOf(ChangeQuantityHoldItemUndoVisible))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stands alone like the other flags. No setter here shows or hides it as a side effect of
    ''' another property changing.
    ''' </summary>
    Public Property RemovedItemReasonsVisible As Boolean
        Get
            Return _RemovedItemReasonsVisible
        End Get
        Set(ByVal value As Boolean)
            If _RemovedItemReasonsVisible <> value Then
                _RemovedItemReasonsVisible = value
                OnPropertyChanged(NameOf(RemovedItemReasonsVisible))
            End If
        End Set
    End Property
    Public Property QuantityVisible As Boolean
        Get
            Return _QuantityVisible
        End Get
        Set(ByVal value As Boolean)
            If _QuantityVisible <> value Then
                _QuantityVisible = value
                OnPropertyChanged(NameOf(QuantityVisible))
            End If
        End Set
    End Property
    Public Property LogoutVisible As Boolean
        Get
            Return _LogoutVisible
        End Get
        Set(ByVal value As Boolean)
            If _LogoutVisible <> value Then
                _LogoutVisible = value
                OnPropertyChanged(NameOf(LogoutVisible))
            End If
        End Set
    End Property
    Public Property CancelOrderVisible As Boolean
        Get
            Return _CancelOrderVisible
        End Get
        Set(ByVal value As Boolean)
            If _CancelOrderVisible <> value Then
                _CancelOrderVisible = value
                OnPropertyChanged(NameOf(CancelOrderVisible))
            End If
        End Set
    End Property
    Public Property VerifyRetailInventoryVisible As Boolean
        Get
            Return _VerifyRetailInventoryVisible
        End Get
        Set(ByVal value As Boolean)
            If _VerifyRetailInventoryVisible <> value Then
                _VerifyRetailInventoryVisible = value
                OnPropertyChanged(NameOf(VerifyRetailInventoryVisible))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not computed from the six numbered slot flags below. With Upcharge1Visible to
    ''' Upcharge6Visible all False, this still returns whatever was last assigned to it. The row can
    ''' therefore be shown with no slot visible unless this flag is also set.
    ''' </summary>
    Public Property UpchargeRowVisible As Boolean
        Get
            Return _UpchargeRowVisible
        End Get
        Set(ByVal value As Boolean)
            If _UpchargeRowVisible <> value Then
                _UpchargeRowVisible = value
                OnPropertyChanged(NameOf(UpchargeRowVisible))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Each numbered slot is a separate property with its own field. Choosing a slot by number
    ''' means picking the matching property by name, for example slot 3 is Upcharge3Visible.
    ''' </summary>
    Public Property Upcharge1Visible As Boolean
        Get
            Return _Upcharge1Visible
        End Get
        Set(ByVal value As Boolean)
            If _Upcharge1Visible <> value Then
                _Upcharge1Visible = value
                OnPropertyChanged(NameOf(Upcharge1Visible))
            End If
        End Set
    End Property
    Public Property Upcharge2Visible As Boolean
        Get
            Return _Upcharge2Visible
        End Get
        Set(ByVal value As Boolean)
            If _Upcharge2Visible <> value Then
                _Upcharge2Visible = value
                OnPropertyChanged(NameOf(Upcharge2Visible))
            End If
        End Set
    End Property
    Public Property Upcharge3Visible As Boolean
        Get
            Return _Upcharge3Visible
        End Get
        Set(ByVal value As Boolean)
            If _Upcharge3Visible <> value Then
                _Upcharge3Visible = value
                OnPropertyChanged(NameOf(Upcharge3Visible))
            End If
        End Set
    End Property
    Public Property Upcharge4Visible As Boolean
        Get
            Return _Upcharge4Visible
        End Get
        Set(ByVal value As Boolean)
            If _Upcharge4Visible <> value Then
                _Upcharge4Visible = value
                OnPropertyChanged(NameOf(Upcharge4Visible))
            End If
        End Set
    End Property
    Public Property Upcharge5Visible As Boolean
        Get
            Return _Upcharge5Visible
        End Get
        Set(ByVal value As Boolean)
            If _Upcharge5Visible <> value Then
                _Upcharge5Visible = value
                OnPropertyChanged(NameOf(Upcharge5Visible))
            End If
        End Set
    End Property
    Public Property Upcharge6Visible As Boolean
        Get
            Return _Upcharge6Visible
        End Get
        Set(ByVal value As Boolean)
            If _Upcharge6Visible <> value Then
                _Upcharge6Visible = value
                OnPropertyChanged(NameOf(Upcharge6Visible))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not exclusive with BarMenuVisible, so both can read True at once. Switching from one menu to
    ''' the other takes two assignments, and each raises its own notification.
    ''' </summary>
    Public Property RegularMenuVisible As Boolean
        Get
            Return _RegularMenuVisible
        End Get
        Set(ByVal value As Boolean)
            If _RegularMenuVisible <> value Then
                _RegularMenuVisible = value
                OnPropertyChanged(NameOf(RegularMenuVisible))
            End If
        End Set
    End Property
    Public Property BarMenuVisible As Boolean
        Get
            Return _BarMenuVisible
        End Get
        Set(ByVal value As Boolean)
            If _BarMenuVisible <> value Then
                _BarMenuVisible = value
                OnPropertyChanged(NameOf(BarMenuVisible))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Last flag in the region. Like the rest, it notifies only under its own name, so any view
    ''' element that depends on it must bind to this property directly.
    ''' </summary>
    Public Property GuestNameVisible As Boolean
        Get
            Return _GuestNameVisible
        End Get
        Set(ByVal value As Boolean)
            If _GuestNameVisible <> value Then
                _GuestNameVisible = value
                OnPropertyChanged(NameOf(GuestNameVisible))
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Private to OrderEntryViewModel, so only code inside this class can create it. CurrentGuids
    ''' is auto-implemented with no initializer, so it is Nothing on a new instance. Calling Add on
    ''' it before a collection is assigned throws NullReferenceException.
    ''' </summary>
    Private Class tmpCombo
        Public Property Name As String
        Public Property Amount As Double
        ''' <summary>
        ''' ObservableCollection raises CollectionChanged when items are added or removed, so a
        ''' bound list can follow those edits. Assigning a whole new collection raises nothing,
        ''' because tmpCombo does not implement property change notification.
        ''' </summary>
        Public Property CurrentGuids As ObservableCollection(Of String)
    End Class

    ''' <summary>
    ''' Public, unlike the other nested classes, so outside code can name it as
    ''' OrderEntryViewModel.OrderItemDiscountAssignmentLookup. It raises no change notifications, so
    ''' changing an instance after the view shows it does not refresh the view.
    ''' </summary>
    Public Class OrderItemDiscountAssignmentLookup
        Public Property DiscountAssignmentId As Integer
        ''' <summary>
        ''' Stored as text, the same type as the entries in tmpCombo.CurrentGuids, so the two can be
        ''' compared without conversion.
        ''' </summary>
        Public Property OrderItemGuid As String
        Public Property OrderItemQty As Double
        Public Property OrderItemName As String
        ''' <summary>
        ''' No line total is stored. For example, OrderItemQty 2 with PriceEach 4.5 gives 9 only if
        ''' some other code multiplies the two.
        ''' </summary>
        Public Property PriceEach As Double
    End Class

    ''' <summary>
    ''' IsSKU sits beside both ItemId and SKU. Both identifiers can be set together, and nothing
    ''' checks that they agree with IsSKU. A new instance reads IsSKU False, ItemId 0 and SKU
    ''' Nothing.
    ''' </summary>
    Private Class LastRegularMenuItemAdded
        Public Property IsSKU As Boolean
        Public Property ItemId As Integer
        Public Property SKU As String
    End Class

    ''' <summary>
    ''' Two counters with no check linking them. Both start at 0, and nothing stops
    ''' MandatoryGroupsCount from being set higher than TotalGroupsCount.
    ''' </summary>
    Private Class RegularModifiersSelected
        Public Property MandatoryGroupsCount As Integer
        Public Property TotalGroupsCount As Integer
    End Class

End Class
End Namespace
