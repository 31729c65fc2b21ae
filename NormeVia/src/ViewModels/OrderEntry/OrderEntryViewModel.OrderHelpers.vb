' Helpers for the order entry screen. Some search the guest checks for an order item that a
' discount assignment already covers. Others work out special prices and tax exemption from the
' current time, order type and menu data. The rest record server transfers, delayed order times,
' customer names and tables on CurrentOrderInfo, and switch the visibility of screens and panels.
' Several helpers show their result by rewriting CurrentOrderInfo.OrderHeaderText, so whichever of
' them runs last decides the header. Every method catches its own exceptions, logs them by method
' name and returns a neutral value (empty string, 0 or no change) instead of throwing.
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports CloudAPI.ApiCalls
Imports CommunityToolkit.Mvvm.Messaging
Imports Newtonsoft.Json
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic

Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel
        Inherits BaseViewModel

#Region "Properties"

#End Region

#Region "Methods"
        ''' <summary>
        ''' Returns the OrderItemGuid of the first order item not marked for removal that the
        ''' assignment covers, searching every guest check in list order, or an empty string when
        ''' none matches or an error is logged. An assignment ItemType of 0 matches on menu type
        ''' plus item id, and 1 matches on menu type plus the item's category id. Any other ItemType
        ''' matches nothing.
        ''' </summary>
        Private Function MenuAssignmentExistsGetGuid(discountAssignment As DiscountAssignment) As String
            Try
                ''This function checks to see if an assignment for this Menu Item already exists since if it does it should be updated instead of adding a duplicate assignment.

                For Each guestCheck In GuestCheckList
                    For Each tic In guestCheck.OrderItems
                        ' Items marked for removal are skipped, so an assignment that only matches
                        ' removed items returns an empty string and a new assignment gets added.
                        If tic.MarkedForRemoval <> True Then
                            If discountAssignment.ItemType = 0 Then    'if assignment is "all" group
                                If tic.ItemType = discountAssignment.MenuType Then
                                    If tic.ItemId = discountAssignment.ItemId Then
                                        Return tic.OrderItemGuid
                                    End If
                                End If
                            ElseIf discountAssignment.ItemType = 1 Then  'if assignment is a specific "Group"
                                ' If tic.ItemType has no value, this item never matches and the
                                ' search moves on.
                                Dim foundGroupId As Integer = MenuCategoryIdFromMenuItemId(tic.ItemId.GetValueOrDefault, tic.ItemType.GetValueOrDefault)
                                ' The category id returns 0 when the item is not found, so for
                                ' example an assignment with ItemId 0 would match any unknown item
                                ' of the same menu type.
                                If tic.ItemType = discountAssignment.MenuType And foundGroupId = discountAssignment.ItemId Then
                                    Return tic.OrderItemGuid
                                End If
                            End If
                        End If
                    Next
                Next

                Return String.Empty
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(MenuAssignmentExistsGetGuid))
                Return String.Empty
            End Try
        End Function
        ''' <summary>
        ''' A menu type of 1 searches the regular menu items, and any other value, including 0 from
        ''' a missing type, searches the bar menu items. The result is the first item with that id,
        ''' and 0 means the item or its category was not found.
        ''' </summary>
        Private Function MenuCategoryIdFromMenuItemId(ItemId As Integer, MenuTypeID As Integer) As Integer
            Try
                ''Simple function given a menu item id find the menu category id that contains it

                Dim categoryId As Integer = 0
                If MenuTypeID = 1 Then
                    Dim foundMenuItem = RegularMenuItems.Where(Function(rm) rm.RegularItemId = ItemId).FirstOrDefault
                    categoryId = If(foundMenuItem Is Nothing, 0, foundMenuItem.MenuCategoryId.GetValueOrDefault)
                Else
                    Dim foundItem = barMenuItems.Where(Function(rm) rm.BarItemId = ItemId).FirstOrDefault
                    categoryId = If(foundItem Is Nothing, 0, foundItem.MenuCategoryId.GetValueOrDefault)
                End If

                Return categoryId
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(MenuCategoryIdFromMenuItemId))
                Return 0
            End Try
        End Function
        Private Sub SetOrderTaxExemptStatus(taxExemptCustomer As Boolean)
            Try
                ' If more than one order type carries the current id, the last one wins. If none
                ' does, TaxExempt keeps whatever value it had before this call.
                For Each ot In Dataservice.OrderTypes
                    If ot.OrderTypeId = CurrentOrderInfo.OrderTypeId Then
                        ''IF the ordertype is NON taxable then all items will be exempt.  This follow Welsanex5 setup.
                        CurrentOrderInfo.TaxExempt = ot.NonTaxable
                    End If
                Next

                ''Instead of using the customer exempt status determine exempt status by the ordertype, but if the customer is
                ''Exempt also set the order to exempt.
                CurrentOrderInfo.TaxExempt = If(taxExemptCustomer = True, True, CurrentOrderInfo.TaxExempt)
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(SetOrderTaxExemptStatus))
            End Try
        End Sub
        ''' <summary>
        ''' Returns an amount to subtract from the bar item's price, not a new price. The first
        ''' special that is active now, on the right day, and tied to this item (type 0) or its
        ''' category (type 1) supplies it. Excluded items and items with no matching special get 0.
        ''' </summary>
        Private Function SpecialPriceDeductBarMenuItem(barItem As BarMenu) As Double
            Try

                If barItem.ExcludeFromSpecialPricing = True Then Return 0

                Dim deductAmount As Double = 0
                Dim results = barMenuSpecials.Where(Function(rs) IsInTimeRange(rs.TimeSpanOn, rs.TimeSpanOff) = True And IsSameDayOfWeekWithNextDayFix(rs.DayOfWeek, rs.TimeSpanOn, rs.TimeSpanOff) = True And ((rs.SpecialType = 0 And rs.BarItemId = barItem.BarItemId) Or (rs.SpecialType = 1 And rs.BarCategoryId = barItem.MenuCategoryId)))

                For Each item In results
                    If IsInTimeRange(item.TimeSpanOn, item.TimeSpanOff) = True And IsSameDayOfWeekWithNextDayFix(item.DayOfWeek, item.TimeSpanOn, item.TimeSpanOff) = True And ((item.SpecialType = 0 And item.BarItemId = barItem.BarItemId) Or (item.SpecialType = 1 And item.BarCategoryId = barItem.MenuCategoryId)) Then
                        ' PriceMethod 0 deducts a fixed amount. Any other value treats Amount as a
                        ' percentage, so a price of 8.00 with Amount 25 deducts 8.00 × 25 × 0.01 =
                        ' 2.00.
                        If item.PriceMethod = 0 Then
                            deductAmount = If(item.Amount Is Nothing, 0, item.Amount.GetValueOrDefault)
                        Else

                            deductAmount = barItem.Price.GetValueOrDefault * If(item.Amount Is Nothing, 0, item.Amount.GetValueOrDefault) * 0.01
                        End If
                        ' Only the first active special counts, so the order of barMenuSpecials
                        ' decides between overlapping specials.
                        Exit For
                    End If
                Next

                Return deductAmount
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(SpecialPriceDeductBarMenuItem))
                Return 0
            End Try
        End Function
        ''' <summary>
        ''' Unlike the bar version, this returns the final price rather than a deduction. It starts
        ''' from the menu price, so excluded items and items with no active special keep their
        ''' normal price.
        ''' </summary>
        Private Function SpecialPriceRegularMenuItem(regularItem As RegularMenu) As Double
            Try
                Dim newPrice As Double = regularItem.Price.GetValueOrDefault

                If regularItem.ExcludeFromSpecialPricing = True Then Return newPrice

                Dim results = regularMenuSpecials.Where(Function(rs) IsInTimeRange(rs.TimeSpanOn, rs.TimeSpanOff) = True And IsSameDayOfWeekWithNextDayFix(rs.DayOfWeek, rs.TimeSpanOn, rs.TimeSpanOff) = True And ((rs.SpecialType = 0 And rs.RegularItemId = regularItem.RegularItemId) Or (rs.SpecialType = 1 And rs.MenuCategoryId = regularItem.MenuCategoryId)))

                For Each item In results
                    If IsInTimeRange(item.TimeSpanOn, item.TimeSpanOff) = True Then
                        If IsSameDayOfWeekWithNextDayFix(item.DayOfWeek.GetValueOrDefault, item.TimeSpanOn, item.TimeSpanOff) = True Then
                            ' PriceMethod 0 replaces the price with the special's Price outright.
                            ' Otherwise, Price is a percentage off: 10.00 with Price 20 gives
                            ' 10.00 − 10.00 × 20 × 0.01 = 8.00.
                            If item.PriceMethod = 0 Then
                                newPrice = item.Price.GetValueOrDefault
                            Else
                                ''Compute percentage off the top and change newPrice to be the computed new price
                                newPrice = regularItem.Price.GetValueOrDefault - (regularItem.Price.GetValueOrDefault * item.Price.GetValueOrDefault * 0.01)
                            End If
                            ' The first active special wins, in the order of regularMenuSpecials.
                            Exit For
                        End If
                    End If
                Next



                Return newPrice
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(SpecialPriceRegularMenuItem))
                Return 0
            End Try
        End Function
        Private Sub TransferServerButtonClicked(userId As Integer)
            Try
                Dim userName As String = String.Empty

                ''Find user name in list
                For Each u In UsersListTransfer
                    ' With no matching user, the name stays empty and the header reads just the
                    ' transfer caption and a colon.
                    If u.UserId = userId Then
                        userName = u.FirstName
                    End If
                Next

                Dim sqlString As String = "Update Tickets Set UserId = " & userId & " Where TicketId = " & CurrentOrderInfo.OrderId

                ' The database update runs before the local order info changes. If it throws, the
                ' catch skips the local changes, and the Finally still hides the transfer panel.
                Dataservice.HttpClient.SQLExecute(sqlString)

                CurrentOrderInfo.TransferServerId = userId
                CurrentOrderInfo.OrderHeaderText = TT_TRANSFERSERVER & ": " & userName
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(TransferServerButtonClicked))
            Finally
                TransferVisible = False
            End Try
        End Sub
        ''' <summary>
        ''' Stores the codes on the shared prep printer settings, so they apply to whatever later
        ''' reads Dataservice.PrepPrinterSettings.
        ''' </summary>
        Public Sub RemotePrinterCashDrawerCodes(CashDrawerCodes As String)

            Try
                Dataservice.PrepPrinterSettings.CashDrawerCodes = CashDrawerCodes
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(RemotePrinterCashDrawerCodes))
            End Try


        End Sub
        Public Sub SetDelayOrderDateTime(DelayOrder As Boolean, DelayOrderDateTime As Date)
            Try

                With CurrentOrderInfo
                    .DelayOrder = DelayOrder
                    ' Clearing the delay resets the delay time to the order's own time stamp, so
                    ' DelayOrderDateTime always holds a usable value.
                    If DelayOrder = True Then
                        .DelayOrderDateTime = DelayOrderDateTime
                    Else
                        .DelayOrderDateTime = .TimeDateStamp
                    End If

                    ''Must track which date and time the order is set for 
                    ''Use button caption of 7:42 PM to signify today's date as an easier shortcut
                    ''For any other date the button shows the date
                    If DelayOrder = True Then
                        ' Today's date compares equal, so the caption shows only the time. Any
                        ' other day, such as tomorrow, shows the short date in the current
                        ' culture's format, with the time left out.
                        .DelayOrderButtonCaption = If(FormatDateTime(DelayOrderDateTime, DateFormat.ShortDate) = FormatDateTime(Now, DateFormat.ShortDate), DelayOrderDateTime.ToString("h:mm tt"), FormatDateTime(DelayOrderDateTime, DateFormat.ShortDate).ToString)
                    Else
                        ' Without a delay, the caption goes back to the plain time label.
                        .DelayOrderButtonCaption = TT_Time
                    End If

                End With
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(SetDelayOrderDateTime))
            End Try
        End Sub
        Public Sub UpdateCustomerNamePrompt(customerName As String)
            Try
                With CurrentOrderInfo

                    .CustomerName = customerName
                    ' The header is replaced by the name even when it is empty, which overwrites
                    ' any table or transfer text set earlier.
                    .OrderHeaderText = customerName
                    ' Len of Nothing is 0, so a null name shows the add-name text just like an
                    ' empty one.
                    .AddEditNameButtonText = If(Len(customerName) > 0, TT_CHANGENAME, TT_ADDNAME)
                    ''Change the text of the set name button to reflect either set or change name text,

                End With
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(UpdateCustomerNamePrompt))
            End Try
        End Sub
        Public Sub UpdateSeatingChartID(seatingChartID As Integer)
            Try

                With CurrentOrderInfo

                    .SeatingChartId = seatingChartID

                    ' If several details share the id, the last one's caption wins. If none
                    ' matches, the id is still stored, but the header and table text keep their
                    ' old values.
                    For Each sc In Dataservice.SeatingChartDetails
                        If sc.SeatingChartId = .SeatingChartId Then
                            .OrderHeaderText = TT_TABLE & " " & sc.TableCaption.Trim

                            .SeatingChartText = sc.TableCaption.Trim
                        End If
                    Next

                End With
                ' Raised explicitly because changing CurrentOrderInfo's members does not raise a
                ' change for the CurrentOrderInfo property itself.
                OnPropertyChanged("CurrentOrderInfo")

            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(UpdateSeatingChartID))
            End Try
        End Sub
        ''' <summary>
        ''' Closes order entry without hiding the center screens. It then tells listeners to refresh
        ''' the user action buttons and reloads the orders list so it reflects any changes.
        ''' </summary>
        Private Sub CancelButtonClicked()
            Try
                ServiceReferences.MainWindowRef.OrderEntryVisible = False

                WeakReferenceMessenger.Default.Send(New RefreshUserActionButtonsMessage())
                ServiceReferences.OrdersListRef.GetOrdersCommand.Execute(0)

            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(CancelButtonClicked))
            End Try
        End Sub
        Private Sub HideOrderEntry()
            Try

                ' Same steps as cancelling, except the center screens are hidden first.
                ServiceReferences.MainWindowRef.HideCenterScreens()
                ServiceReferences.MainWindowRef.OrderEntryVisible = False

                WeakReferenceMessenger.Default.Send(New RefreshUserActionButtonsMessage())
                ServiceReferences.OrdersListRef.GetOrdersCommand.Execute(0)

            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(HideOrderEntry))
            End Try
        End Sub
        Private Sub ShowAgeVerification(minimumAge As Integer)
            Try
                ' The customer data window is requested before the age verification reference is
                ' used, and the age check is reset with the new minimum before it is made visible.
                WeakReferenceMessenger.Default.Send(New LazyLoadWindowMessage() With {.LazyLoadWindowType = LazyLoadWindowType.CustomerData})
                ServiceReferences.AgeVerificationRef.StartOver(minimumAge)

                ServiceReferences.MainWindowRef.AgeVerificationVisible = True
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, NameOf(ShowAgeVerification))
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Setting the same value does nothing. A change raises PropertyChanged, and only a change
        ''' to visible also sends the ModifierViewModelIsVisibleChanged message, so hiding sends
        ''' none.
        ''' </summary>
        Public Property ModifiersVisible As Boolean
            Get
                Return _modifiersVisible
            End Get
            Set(value As Boolean)
                If _modifiersVisible = value Then Return
                _modifiersVisible = value
                OnPropertyChanged("ModifiersVisible")

                If value = True Then
                    WeakReferenceMessenger.Default.Send(New MessengerOrderEntryScreen() With {.MessageType = eMessengerOrderEntryScreen.ModifierViewModelIsVisibleChanged})
                End If
            End Set
        End Property

        ''' <summary>
        ''' Like the other visibility flags below, it notifies bindings only when the value actually
        ''' changes.
        ''' </summary>
        Public Property SettleOrderVisible As Boolean
            Get
                Return _SettleOrderVisible
            End Get
            Set(value As Boolean)
                If _SettleOrderVisible = value Then Return
                _SettleOrderVisible = value
                OnPropertyChanged(NameOf(SettleOrderVisible))
            End Set
        End Property

        Public Property SettleOrderCashBankVisible As Boolean
            Get
                Return _SettleOrderCashBankVisible
            End Get
            Set(value As Boolean)
                If _SettleOrderCashBankVisible = value Then Return
                _SettleOrderCashBankVisible = value
                OnPropertyChanged(NameOf(SettleOrderCashBankVisible))
            End Set
        End Property

        Public Property SettleOrderManualCreditVisible As Boolean
            Get
                Return _SettleOrderManualCreditVisible
            End Get
            Set(value As Boolean)
                If _SettleOrderManualCreditVisible = value Then Return
                _SettleOrderManualCreditVisible = value
                OnPropertyChanged(NameOf(SettleOrderManualCreditVisible))
            End Set
        End Property

        Public Property MiscVisible As Boolean
            Get
                Return _MiscVisible
            End Get
            Set(value As Boolean)
                If _MiscVisible = value Then Return
                _MiscVisible = value
                OnPropertyChanged(NameOf(MiscVisible))
            End Set
        End Property

        Public Property ScaleVisible As Boolean
            Get
                Return _ScaleVisible
            End Get
            Set(value As Boolean)
                If _ScaleVisible = value Then Return
                _ScaleVisible = value
                OnPropertyChanged(NameOf(ScaleVisible))
            End Set
        End Property

        ''' <summary>
        ''' Backs the guests popup. An unchanged value raises no notification.
        ''' </summary>
        Public Property DisplayGuestsPopup As Boolean
            Get
                Return _DisplayGuestsPopup
            End Get
            Set(value As Boolean)
                If _DisplayGuestsPopup = value Then Return
                _DisplayGuestsPopup = value
                OnPropertyChanged(NameOf(DisplayGuestsPopup))
            End Set
        End Property

    End Class
End Namespace
