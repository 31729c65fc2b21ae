' Order-entry view-model code covering mandatory modifier-group highlighting, fixed-width receipt
' line formatting, menu-item stock checks, scale weight entry, time-based item timers and a set of
' bound flags for the order screen. Most methods wrap their work in Try/Catch and pass failures to
' WriteErrorLog. Where such a method returns a value, it falls back to a fixed result instead of
' throwing. Properties share one pattern: a backing field, an early return when the value is
' unchanged, then a change notification. A few setters also update dependent properties:
' WeightMode drives ScaleNumberPadVisible, and ManualWeight drives ManualWeightText and the number
' pad's Enter button. The timer methods that change item state or hold time call GetTotals against
' CurrentOrderInfo and GuestCheckList to recompute totals.
Imports LormeTia
Imports LormeTia.Enums
Imports IxdeRia.Unmapped
Imports NormeVia.ViewModels.Base
Imports PosExtensionsStandard
Imports PosViewModelsShared.UtilitiesShared
Imports SettingsHelpers
Imports SettingsHelpers.ErrorLog
Imports System.Collections.Concurrent

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Colours the selected modifier group's required marker. A mandatory group starts red on
    ''' white. It switches back to transparent on black as soon as any modifier on the selected
    ''' order item matches a selected modifier. Non-mandatory groups keep whatever colours they
    ''' already had.
    ''' </summary>
    Private Sub VerifyModifierGroupSelection()
        Try
            If SelectedModifierGroup.Mandatory Then

                SelectedModifierGroup.RequiredBackgroundColor = "Red"
                SelectedModifierGroup.RequiredTextColor = "White"

                ' The nested loops compare every order-item modifier with every selected modifier.
                ' Any single match is enough to clear the warning. The match compares the
                ' modifier's ModifierGuid string with the RowGuid converted to a string.
                For Each modifier In SelectedOrderItem.Modifiers
                    For Each groupitem In SelectedModifiers
                        If modifier.ModifierGuid = groupitem.RowGuid.ToString() Then
                            SelectedModifierGroup.RequiredBackgroundColor = "Transparent"
                            SelectedModifierGroup.RequiredTextColor = "Black"
                        End If
                    Next
                Next
            End If
            ' The notification is raised whether or not the group is mandatory, using this dotted
            ' name string as given.
            OnPropertyChanged("SelectedModifierGroup.RequiredPickOneTextVisibility")
        Catch ex As Exception

            WriteErrorLog(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Only delegates to FormatSimpleGuestCheck, logging anything it throws so the caller never
    ''' sees the exception.
    ''' </summary>
    Public Sub OrderItemDisplayFormatX()

        Try

            FormatSimpleGuestCheck()

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Pads the left text with spaces so that left text, padding, right text and extraChars
    ''' together fill a 30-character print line. For example, "Burger" and "9.99" with extraChars 2
    ''' loop 30 - 10 - 2 = 18 times, giving a 28-character string. When the two texts already exceed
    ''' the width, the loop runs zero times and they are simply joined.
    ''' </summary>
    Private Function ExpandLine(ByVal strLineLeft As String, ByVal strLineRight As String, ByVal extraChars As Integer) As String
        Try
            ' Both branches yield 30, so the width is the same on either device type.
            Dim PrintWidth = If(XamarinIsPhone, 30, 30)

            For i = 1 To PrintWidth - Len(strLineLeft & strLineRight) - extraChars
                strLineLeft = strLineLeft & " "
            Next
            ExpandLine = strLineLeft & strLineRight
        Catch ex As Exception

            WriteErrorLog(ex)
            ' On failure the caller still gets the two parts joined, just without padding.
            Return strLineLeft & strLineRight
        End Try
    End Function

    ''' <summary>
    ''' Builds a separator of exactly 33 dashes by appending one character per loop pass.
    ''' </summary>
    Private Function DashedLine() As String
        DashedLine = String.Empty

        For i = 1 To 33
            DashedLine = DashedLine & "-"
        Next i

    End Function

    ''' <summary>
    ''' Returns False only when menu-item counters are enabled and the selected menu item's counter
    ''' is below its current quantity plus quantityToAdd. In that case it also fills in and shows
    ''' the generic error panel. Counters being off, or a non-menu item type, skip the check and
    ''' return True.
    ''' </summary>
    Private Function VerifyRemainingQuantity(quantityToAdd As Integer) As Boolean
        Try
            If MenuItemCountersEnabled Then
                If SelectedOrderItem.ItemType <> eItemTypeId.MenuItem Then Return True
            Else
                Return True
            End If
            ' DefaultIfEmpty(-1) turns "no counter row for this item" into -1. If several rows
            ' match, FirstOrDefault takes the first one.
            Dim remaining = (From x In MenuItemCounters Where x.ItemId = SelectedOrderItem.ItemId Select x.CurrentQuantity).DefaultIfEmpty(-1).FirstOrDefault()

            'If there is no quantity to check against, don't check anything.
            If remaining = -1 Then Return True

            ' For example, with remaining 5, Qty 3 and quantityToAdd 3, the check is 5 >= 6, which
            ' is False. The item is refused and the message reports 5 available.
            Dim enoughQuantity = remaining >= SelectedOrderItem.Qty + quantityToAdd
            If Not enoughQuantity Then
                GenericErrorTitle = TT_ITEMQUANTITYERROR
                GenericErrorDescription = TT_INSUFFICIENTQUANTITY & Environment.NewLine + Environment.NewLine
                GenericErrorDescription += TT_ITEMNAME & ": " & SelectedOrderItem.ItemName & Environment.NewLine
                GenericErrorDescription += TT_AVAILABLE & ": " & remaining & Environment.NewLine + Environment.NewLine

                GenericErrorVisible = True
            End If

            Return enoughQuantity.Value
        Catch ex As Exception

            WriteErrorLog(ex)
            ' An exception lets the item through rather than blocking the order.
            Return True 'Defaults to True if we hit an error.
        End Try
    End Function

    ''' <summary>
    ''' The unit text is appended to ManualWeightText when ManualWeight is set. ManualWeightText is
    ''' rebuilt only in that setter, so it uses the unit in effect at that moment.
    ''' </summary>
    Public Property UnitMeasure As String
        Get
            Return _UnitMeasure
        End Get
        Set(ByVal value As String)
            If Equals(_UnitMeasure, value) Then
                Return
            End If
            _UnitMeasure = value
            OnPropertyChanged(nameof(UnitMeasure))
        End Set
    End Property

    ''' <summary>
    ''' Driven by WeightMode: it becomes True exactly when the mode is _manualWeight.
    ''' </summary>
    Public Property ScaleNumberPadVisible As Boolean
        Get
            Return _ScaleNumberPadVisible
        End Get
        Set(ByVal value As Boolean)
            If _ScaleNumberPadVisible = value Then
                Return
            End If
            _ScaleNumberPadVisible = value
            OnPropertyChanged(nameof(ScaleNumberPadVisible))
        End Set
    End Property

    ''' <summary>
    ''' Set by the ManualWeight setter, so Enter is enabled only for a positive numeric weight.
    ''' </summary>
    Public Property ScaleNumberPadEnterButtonEnabled As Boolean
        Get
            Return _ScaleNumberPadEnterButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _ScaleNumberPadEnterButtonEnabled = value Then
                Return
            End If
            _ScaleNumberPadEnterButtonEnabled = value
            OnPropertyChanged(nameof(ScaleNumberPadEnterButtonEnabled))
        End Set
    End Property

    Public Property ScaleWeightErrorVisible As Boolean
        Get
            Return _ScaleWeightErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _ScaleWeightErrorVisible = value Then
                Return
            End If
            _ScaleWeightErrorVisible = value
            OnPropertyChanged(nameof(ScaleWeightErrorVisible))
        End Set
    End Property

    Public Property ScaleAddItemEnabled As Boolean
        Get
            Return _ScaleAddItemEnabled
        End Get
        Set(ByVal value As Boolean)
            If _ScaleAddItemEnabled = value Then
                Return
            End If
            _ScaleAddItemEnabled = value
            OnPropertyChanged(nameof(ScaleAddItemEnabled))
        End Set
    End Property

    Public Property ScaleManualAddItemEnabled As Boolean
        Get
            Return _ScaleManualAddItemEnabled
        End Get
        Set(ByVal value As Boolean)
            If _ScaleManualAddItemEnabled = value Then
                Return
            End If
            _ScaleManualAddItemEnabled = value
            OnPropertyChanged(nameof(ScaleManualAddItemEnabled))
        End Set
    End Property

    ''' <summary>
    ''' Holds the text built by UpdateScaleSerialPortLog, newest entry first and capped at 2000
    ''' characters.
    ''' </summary>
    Public Property ScaleSerialPortLog As String
        Get
            Return _ScaleSerialPortLog
        End Get
        Set(ByVal value As String)
            If Equals(_ScaleSerialPortLog, value) Then
                Return
            End If
            _ScaleSerialPortLog = value
            OnPropertyChanged(nameof(ScaleSerialPortLog))
        End Set
    End Property

    ''' <summary>
    ''' Also gates logging: UpdateScaleSerialPortLog does nothing while this is False.
    ''' </summary>
    Public Property ScaleSettingsVisible As Boolean
        Get
            Return _ScaleSettingsVisible
        End Get
        Set(ByVal value As Boolean)
            If _ScaleSettingsVisible = value Then
                Return
            End If
            _ScaleSettingsVisible = value
            OnPropertyChanged(nameof(ScaleSettingsVisible))
        End Set
    End Property

    Public Property ScaleEnabled As Boolean
        Get
            Return _ScaleEnabled
        End Get
        Set(ByVal value As Boolean)
            If _ScaleEnabled = value Then
                Return
            End If
            _ScaleEnabled = value
            OnPropertyChanged(nameof(ScaleEnabled))
        End Set
    End Property

    Public Property ScaleSettingsInfo As ScaleSettingsInfo
        Get
            Return _ScaleSettingsInfo
        End Get
        Set(ByVal value As ScaleSettingsInfo)
            If Equals(_ScaleSettingsInfo, value) Then
                Return
            End If
            _ScaleSettingsInfo = value
            OnPropertyChanged(nameof(ScaleSettingsInfo))
        End Set
    End Property


    Public Property LiveWeight As String
        Get
            Return _LiveWeight
        End Get
        Set(ByVal value As String)
            If Equals(_LiveWeight, value) Then
                Return
            End If
            _LiveWeight = value
            OnPropertyChanged(nameof(LiveWeight))
        End Set
    End Property

    Public Property LiveWeightText As String
        Get
            Return _LiveWeightText
        End Get
        Set(ByVal value As String)
            If Equals(_LiveWeightText, value) Then
                Return
            End If
            _LiveWeightText = value
            OnPropertyChanged(nameof(LiveWeightText))
        End Set
    End Property

    ''' <summary>
    ''' Besides notifying, the setter shows the scale number pad for manual weight mode and hides it
    ''' for every other mode.
    ''' </summary>
    Public Property WeightMode As eWeightMode
        Get
            Return _weightMode
        End Get
        Set(value As eWeightMode)
            If _weightMode = value Then Return
            _weightMode = value
            OnPropertyChanged(NameOf(WeightMode))
            ScaleNumberPadVisible = value = eWeightMode._manualWeight
        End Set
    End Property

    ''' <summary>
    ''' Each distinct change rebuilds the display text and re-evaluates whether Enter can be
    ''' pressed. For example, "1.5" with UnitMeasure "lb" gives "1.5 lb" and enables Enter. "0",
    ''' "abc" or an empty string disable it.
    ''' </summary>
    Public Property ManualWeight As String

        Get
            Return _manualWeight
        End Get
        Set(value As String)
            If Equals(_manualWeight, value) Then Return
            _manualWeight = value
            If ManualWeight <> "" Then
                ManualWeightText = ManualWeight & " " & UnitMeasure
            Else
                ManualWeightText = ""
            End If
            ' IsNumeric is checked first, and AndAlso short-circuits, so CDbl never sees
            ' non-numeric text.
            ScaleNumberPadEnterButtonEnabled = IsNumeric(ManualWeight) AndAlso CDbl(ManualWeight) > 0

            OnPropertyChanged(NameOf(ManualWeight))
        End Set
    End Property

    Sub ReadStatusSerialPort()

    End Sub

    Sub ZeroScaleSerialPort()

    End Sub

    Public Sub CloseSerialPort()

    End Sub


    ''' <summary>
    ''' Prepends a timestamped entry followed by a blank line, so the newest entry sits at the top.
    ''' </summary>
    Private Sub UpdateScaleSerialPortLog(logEntry As String)
        Try

            If Not ScaleSettingsVisible Then Return

            ScaleSerialPortLog = Now.ToString("     hh:mm:ss.fff") & "     " & logEntry + Environment.NewLine + Environment.NewLine + ScaleSerialPortLog
            ' Truncating from the left keeps the newest text and drops the oldest entries off the
            ' end once 2000 characters are exceeded.
            ScaleSerialPortLog = Left(ScaleSerialPortLog, 2000)

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Collects the GuestID of each guest check in GuestCheckList order. An empty GuestCheckList
    ''' gives an empty list, while an exception gives Nothing, so callers see two different results
    ''' for those cases.
    ''' </summary>
    Private Function GuestEnumeration() As List(Of Integer)

        Dim GuestIds As List(Of Integer)

        Try
            GuestIds = New List(Of Integer)

            For Each guest In GuestCheckList
                GuestIds.Add(guest.GuestID)
            Next

            Return GuestIds
        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Zeroes the Amount of every current discount whose DiscountId equals 99999 and leaves all
    ''' other discounts untouched.
    ''' </summary>
    Private Sub RemoveFixedDiscounts()

        Try

            For Each item In DiscountsCurrentList _
                                .Where(Function(x) x.DiscountId = 99999)
                item.Amount = 0 'Fixed Discounts are not multiplied by percentage.
            Next


        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only raises the confirmation flag. The actual stop is done separately by StopTimer.
    ''' </summary>
    Private Sub ShowStopTimerConfirmation()
        Try

            StopTimerConfirmationVisible = True


        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Recalculates totals and then marks the selected order item as a stopped time-based item. The
    ''' call to GetTotals happens before the status change. After the change, the stop button is
    ''' hidden.
    ''' </summary>
    Private Sub StopTimer()

        Try
            GetTotals(CurrentOrderInfo, GuestCheckList)
            SelectedOrderItem.ItemStatusID = LormeTia.Enums.eItemStatusID.TimeBasedStopped
            StopTimerButtonVisible = False
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Every TimeBasedActive item on every guest check becomes TimeBasedStopped. Items in any other
    ''' status are left as they are. Totals are recomputed once after the whole loop, so they
    ''' reflect every stopped item together.
    ''' </summary>
    Private Sub StopAllTimers()

        Try
            'Get Each guestcheck, stop all timers.
            'Reset totals:
            For Each guestcheck In GuestCheckList
                For Each orderitem In guestcheck.OrderItems
                    If orderitem.ItemStatusID = LormeTia.Enums.eItemStatusID.TimeBasedActive Then
                        orderitem.ItemStatusID = LormeTia.Enums.eItemStatusID.TimeBasedStopped
                    End If
                Next
            Next

            GetTotals(CurrentOrderInfo, GuestCheckList)

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Resets the selected item's HoldDateTime to TimeBasedOrderItemStart and then recomputes
    ''' totals so any time-based charge follows the new start.
    ''' </summary>
    Private Sub TimeBasedClockUpdateTime()

        Try
            SelectedOrderItem.HoldDateTime = TimeBasedOrderItemStart
            GetTotals(CurrentOrderInfo, GuestCheckList)

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Scans all guest checks and returns True at the first TimeBasedActive item. It returns False
    ''' when there are none, including for an empty GuestCheckList, or when an exception occurs.
    ''' </summary>
    Private Function OrderHasTimeBasedItems() As Boolean


        Try
            For Each guestcheck In GuestCheckList
                For Each orderitem In guestcheck.OrderItems
                    If orderitem.ItemStatusID = LormeTia.Enums.eItemStatusID.TimeBasedActive Then
                        Return True
                    End If
                Next
            Next
            Return False

        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The setter's change check compares queue references, so assigning the same queue instance
    ''' raises no notification.
    ''' </summary>
    Public Property CustomerSearchResults As ConcurrentQueue(Of CustomerSearchResult)
        Get
            Return _CustomerSearchResults
        End Get
        Set(ByVal value As ConcurrentQueue(Of CustomerSearchResult))
            If Equals(_CustomerSearchResults, value) Then
                Return
            End If
            _CustomerSearchResults = value
            OnPropertyChanged(NameOf(CustomerSearchResults))
        End Set
    End Property

    ''' <summary>
    ''' Each real change to the query notifies bindings first and then re-runs
    ''' FilterCustomerSearchResults. Setting the same text again does neither.
    ''' </summary>
    Public Property CustomerSearchQuery As String
        Get
            Return _customerSearchQuery
        End Get
        Set(value As String)
            If Equals(_customerSearchQuery, value) Then Return
            _customerSearchQuery = value
            OnPropertyChanged(NameOf(CustomerSearchQuery))
            FilterCustomerSearchResults()
        End Set
    End Property

    Public Property SearchMenuTypeButtonVisible As Boolean
        Get
            Return _SearchMenuTypeButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _SearchMenuTypeButtonVisible = value Then
                Return
            End If
            _SearchMenuTypeButtonVisible = value
            OnPropertyChanged(NameOf(SearchMenuTypeButtonVisible))
        End Set
    End Property

    Public Property SearchButtonVisible As Boolean
        Get
            Return _SearchButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _SearchButtonVisible = value Then
                Return
            End If
            _SearchButtonVisible = value
            OnPropertyChanged(nameof(SearchButtonVisible))
        End Set
    End Property

    Public Property QuantityFractionsVisible As Boolean
        Get
            Return _QuantityFractionsVisible
        End Get
        Set(ByVal value As Boolean)
            If _QuantityFractionsVisible = value Then
                Return
            End If
            _QuantityFractionsVisible = value
            OnPropertyChanged(NameOf(QuantityFractionsVisible))
        End Set
    End Property

    Public Property PaymentButtonsBottomVisible As Boolean
        Get
            Return _PaymentButtonsBottomVisible
        End Get
        Set(ByVal value As Boolean)
            If _PaymentButtonsBottomVisible = value Then
                Return
            End If
            _PaymentButtonsBottomVisible = value
            OnPropertyChanged(NameOf(PaymentButtonsBottomVisible))
        End Set
    End Property

    Public Property BarPrepVisible As Boolean
        Get
            Return _BarPrepVisible
        End Get
        Set(ByVal value As Boolean)
            If _BarPrepVisible = value Then
                Return
            End If
            _BarPrepVisible = value
            OnPropertyChanged(NameOf(BarPrepVisible))
        End Set
    End Property

    Public Property RefundButtonVisible As Boolean
        Get
            Return _RefundButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _RefundButtonVisible = value Then
                Return
            End If
            _RefundButtonVisible = value
            OnPropertyChanged(NameOf(RefundButtonVisible))
        End Set
    End Property

    Public Property SubmitOrderInProgress As Boolean
        Get
            Return _SubmitOrderInProgress
        End Get
        Set(ByVal value As Boolean)
            If _SubmitOrderInProgress = value Then
                Return
            End If
            _SubmitOrderInProgress = value
            OnPropertyChanged(NameOf(SubmitOrderInProgress))
        End Set
    End Property

    Public Property AddRegularMenuItemInProgress As Boolean
        Get
            Return _AddRegularMenuItemInProgress
        End Get
        Set(ByVal value As Boolean)
            If _AddRegularMenuItemInProgress = value Then
                Return
            End If
            _AddRegularMenuItemInProgress = value
            OnPropertyChanged(NameOf(AddRegularMenuItemInProgress))
        End Set
    End Property

    Public Property DisplayPriceOnMenuItemButtons As Boolean
        Get
            Return _DisplayPriceOnMenuItemButtons
        End Get
        Set(ByVal value As Boolean)
            If _DisplayPriceOnMenuItemButtons = value Then
                Return
            End If
            _DisplayPriceOnMenuItemButtons = value
            OnPropertyChanged(NameOf(DisplayPriceOnMenuItemButtons))
        End Set
    End Property

    Public Property CurrentGuestFilter As Boolean
        Get
            Return _CurrentGuestFilter
        End Get
        Set(ByVal value As Boolean)
            If _CurrentGuestFilter = value Then
                Return
            End If
            _CurrentGuestFilter = value
            OnPropertyChanged(NameOf(CurrentGuestFilter))
        End Set
    End Property

    Public Property IsValidCorrection As Boolean
        Get
            Return _IsValidCorrection
        End Get
        Set(ByVal value As Boolean)
            If _IsValidCorrection = value Then
                Return
            End If
            _IsValidCorrection = value
            OnPropertyChanged(NameOf(IsValidCorrection))
        End Set
    End Property

    Public Property DisplayPriceRuleMessage As Boolean
        Get
            Return _DisplayPriceRuleMessage
        End Get
        Set(ByVal value As Boolean)
            If _DisplayPriceRuleMessage = value Then
                Return
            End If
            _DisplayPriceRuleMessage = value
            OnPropertyChanged(NameOf(DisplayPriceRuleMessage))
        End Set
    End Property

End Class
End Namespace
