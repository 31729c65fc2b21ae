' Holds order-entry helpers for pre-tax discount checks, event pricing and guest-check display.
' Discount validation reads the chosen discount from DiscountsAllList, counts its copies in
' DiscountsCurrentList, and writes any rejection reason into DiscountErrorDescription for the
' caller to show. Event lookups scan Dataservice.EventPricing and prefer an enabled manual event
' over one whose time window is open. The menu-type check builds on that event result. The
' remaining members drive the recall command, the guest counter text and a placeholder guest check
' kept last in GuestCheckList.
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Returns True only when the discount on the order has at least one DiscountAssignment row,
    ''' and in that case it first runs the menu-assignment pre-tax adjustment as a side effect.
    ''' </summary>
    Private Function IsMultiPartDiscountPreTax(ByVal currentDiscountGuid As String) As Boolean
        Try

            ' If no current discount has this guid, lDiscount is Nothing, so the next query throws
            ' and the catch returns False.
            Dim lDiscount As Discount = (From d In DiscountsCurrentList Where d.CurrentDiscountGuid = currentDiscountGuid).FirstOrDefault
            Dim lDiscountsList As IEnumerable(Of DiscountAssignment) = From d In Dataservice.DiscountAssignments Where d.DiscountId = lDiscount.DiscountId

            If lDiscountsList.Count > 0 Then

                DiscountMenuAssignmentPreTax(currentDiscountGuid) 'get highest and then remove or reduce this discount total amount

                Return True

            Else

                Return False

            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "IsMultiPartDiscountPreTax")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds the first order item with this guid across all guest checks and sums its modifiers'
    ''' OriginalPrice values. For example, modifiers priced 0.50 and 1.25 give 1.75. It returns 0
    ''' when no item matches, and also when a price has no value, because .Value then throws into
    ''' the catch.
    ''' </summary>
    Private Function OrderItemModifiersTotal(ByVal orderItemGuid As String) As Double
        Try
            For Each guestCheck In GuestCheckList
                For Each lOrderItem In guestCheck.OrderItems
                    If lOrderItem.OrderItemGuid = orderItemGuid Then
                        Return lOrderItem.Modifiers.Sum(Function(x) x.OriginalPrice.Value)
                    End If
                Next
            Next

            Return 0
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "OrderItemModifiersTotal")
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Runs the checks in a fixed order (weekday, per-order limit, date range, time window, order
    ''' minimum, order type), and the first failure sets DiscountErrorDescription and returns False.
    ''' The message is cleared up front so a pass leaves it empty.
    ''' </summary>
    Private Function DiscountValidateSelectedPreTax(ByVal discountId As Integer, ByVal alreadyOnList As Boolean) As Boolean

        Try

            DiscountErrorDescription = String.Empty

            ' These two ids skip every check.
            If discountId = 99999 Or discountId = 88888 Then Return True

            Dim lDiscount As Discount = (From d In DiscountsAllList Where d.DiscountId = discountId).FirstOrDefault

            'Validate dates
            Dim lDate As Date = Now.ToShortDateString
            ' The round trip through ToShortDateString drops the time part, so the later
            ' comparisons are by calendar day. When both dates are unset, both become the default
            ' date and the range check below is skipped.
            Dim lDiscountsStartDate As Date = lDiscount.StartDate.GetValueOrDefault.ToShortDateString
            Dim lDiscountEndDate As Date = lDiscount.EndDate.GetValueOrDefault.ToShortDateString

            ' With Sunday as the first day, Weekday gives 1 for Sunday through 7 for Saturday,
            ' matching Day1 to Day7. For example, a Wednesday gives 4, so Day4 must be True.
            If Weekday(Now, FirstDayOfWeek.Sunday) = 1 Then
                If lDiscount.Day1 = False Then
                    DiscountErrorDescription = TT_NOTVALIDON + " " + WeekdayName(Weekday(Now, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).ToUpper
                    Return False
                End If
            ElseIf Weekday(Now, FirstDayOfWeek.Sunday) = 2 Then
                If lDiscount.Day2 = False Then
                    DiscountErrorDescription = TT_NOTVALIDON + " " + WeekdayName(Weekday(Now, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).ToUpper
                    Return False
                End If
            ElseIf Weekday(Now, FirstDayOfWeek.Sunday) = 3 Then
                If lDiscount.Day3 = False Then
                    DiscountErrorDescription = TT_NOTVALIDON + " " + WeekdayName(Weekday(Now, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).ToUpper
                    Return False
                End If
            ElseIf Weekday(Now, FirstDayOfWeek.Sunday) = 4 Then
                If lDiscount.Day4 = False Then
                    DiscountErrorDescription = TT_NOTVALIDON + " " + WeekdayName(Weekday(Now, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).ToUpper
                    Return False
                End If
            ElseIf Weekday(Now, FirstDayOfWeek.Sunday) = 5 Then
                If lDiscount.Day5 = False Then
                    DiscountErrorDescription = TT_NOTVALIDON + " " + WeekdayName(Weekday(Now, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).ToUpper
                    Return False
                End If
            ElseIf Weekday(Now, FirstDayOfWeek.Sunday) = 6 Then
                If lDiscount.Day6 = False Then
                    DiscountErrorDescription = TT_NOTVALIDON + " " + WeekdayName(Weekday(Now, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).ToUpper
                    Return False
                End If
            ElseIf Weekday(Now, FirstDayOfWeek.Sunday) = 7 Then
                If lDiscount.Day7 = False Then
                    DiscountErrorDescription = TT_NOTVALIDON + " " + WeekdayName(Weekday(Now, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).ToUpper
                    Return False
                End If
            End If

            'Validate discount limit
            Dim lDiscountCount As Integer = 0
            ' Counts how many times this discount id is already applied to the order.
            For Each d In DiscountsCurrentList
                If d.DiscountId = discountId Then
                    lDiscountCount += 1
                End If
            Next

            ' The limit applies only when adding a new copy. For example, if
            ' IdenticalDiscountsPerTicket is 2 and two copies exist, 2 >= 2 rejects a third.
            If alreadyOnList = False Then
                If lDiscountCount > 0 Then
                    If lDiscountCount >= lDiscount.IdenticalDiscountsPerTicket Then
                        DiscountErrorDescription = "LIMIT " + lDiscount.IdenticalDiscountsPerTicket.ToString + " PER ORDER"
                        Return False
                    End If
                End If
            End If

            'validate dates and times
            If lDiscountsStartDate <> lDiscountEndDate Then
                If (lDate < lDiscountsStartDate) Then
                    DiscountErrorDescription = "DISCOUNT STARTS ON " + FormatDateTime(lDiscountsStartDate, DateFormat.ShortDate).ToString
                    Return False
                ElseIf (lDate > lDiscountEndDate) Then
                    DiscountErrorDescription = "DISCOUNT EXPIRED ON " + FormatDateTime(lDiscountEndDate, DateFormat.ShortDate).ToString
                    Return False
                End If
            End If

            Dim lDiscountsStartTime As TimeSpan = lDiscount.StartTime.GetValueOrDefault.TimeOfDay
            Dim lDiscountEndTime As TimeSpan = lDiscount.EndTime.GetValueOrDefault.TimeOfDay

            ' Equal start and end times mean no window, so the time restriction is skipped even
            ' when RestrictTime is set.
            If lDiscount.RestrictTime = True Then
                If lDiscountsStartTime <> lDiscountEndTime AndAlso IsInTimeRange(lDiscountsStartTime, lDiscountEndTime) = False Then
                    DiscountErrorDescription = "DISCOUNT ONLY VALID FROM " + Strings.Format(Today.Add(lDiscountsStartTime), "h:mm tt") + " AND " + Strings.Format(Today.Add(lDiscountEndTime), "h:mm tt")
                    Return False
                End If
            End If


            'Validate order minimum
            Dim lOrderTotal As Double? = CurrentOrderInfo.Subtotal + CurrentOrderInfo.DeliveryCharge + CurrentOrderInfo.SurchargeAmount + CurrentOrderInfo.GratuityAmount

            ' Only this GetTotalFix result is compared against the minimum. If it is Nothing, the
            ' lifted comparison yields Nothing, which If treats as False, so the minimum does not
            ' block.
            lOrderTotal = GetTotalFix(CurrentOrderInfo, GuestCheckList)

            Dim lMinimumDescriptionText As String = ""

            ' This flag only changes the wording of the message, not the amount compared.
            If discountOrderMinimumBasedOnSubtotalOnly Or VatTax Then
                lMinimumDescriptionText = "MINIMUM ORDER SUBTOTAL"
            Else
                lMinimumDescriptionText = "MINIMUM ORDER TOTAL"
            End If

            If lDiscount.OrderMinimum > lOrderTotal Then
                DiscountErrorDescription = lMinimumDescriptionText + " " + FormatCurrency(lDiscount.OrderMinimum) + " " + TT_REQUIRED
                Return False
            End If

            ' An OrderTypeId of 0 means the discount is valid for any order type.
            If lDiscount.OrderTypeId <> 0 Then

                If lDiscount.OrderTypeId <> CurrentOrderInfo.OrderTypeId Then
                    Dim lOrderType As OrderType = (From d In Dataservice.OrderTypes Where d.OrderTypeId = lDiscount.OrderTypeId).FirstOrDefault
                    DiscountErrorDescription = "DISCOUNT ONLY VALID FOR " + lOrderType.OrderType1 + " ORDERS"
                    Return False
                End If

            End If


            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DiscountValidateSelectedPreTax")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the first enabled manual event in list order. In an Integer function, Nothing is 0,
    ''' so 0 means none was found.
    ''' </summary>
    Private Function GetActiveManualEventId() As Integer
        Try

            For Each ep As EventPricing In Dataservice.EventPricing
                If ep.SpecialType = EventPricing.EventType.ManualEvent AndAlso ep.Disable = False Then
                    Return ep.EventId
                End If
            Next

            Return Nothing
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetActiveManualEventId")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Matches any enabled event whose start and finish bracket the current time, whatever its
    ''' SpecialType, and returns the first in list order, or 0.
    ''' </summary>
    Private Function GetActivateAutomaticEventId() As Integer
        Try

            For Each ep As EventPricing In Dataservice.EventPricing
                If ep.Disable = False AndAlso ep.StartDateTime <= Now AndAlso ep.FinishDateTime >= Now Then
                    Return ep.EventId
                End If
            Next

            Return Nothing
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetActivateAutomaticEventId")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A manual event wins. The comparison with Nothing tests for 0, and only then is the
    ''' time-window search used, so 0 from both means no active event.
    ''' </summary>
    Public Function GetActiveEventId() As Integer
        Try
            Dim lEventId As Integer = 0

            lEventId = GetActiveManualEventId()

            If lEventId = Nothing Then
                Return GetActivateAutomaticEventId()
            Else
                Return lEventId
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetActiveEventId")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Takes 1 for table service and 2 for counter service; any other value returns False. When
    ''' several pricing rows share the active event id, the last one's MenuType decides.
    ''' </summary>
    Public Function GetActiveEventMenuTypeEnabled(ByVal lMenuType As Integer) As Boolean
        Try
            Dim lEventId As Integer = GetActiveEventId()
            Dim lMenuTypeEnabled As Integer = 0

            'Get the menutype (Table and/or Counter Service) for the current event
            For Each ep As EventPricing In Dataservice.EventPricing
                If ep.EventId = lEventId Then
                    ' A row without a MenuType value throws here, and the catch returns False.
                    lMenuTypeEnabled = ep.MenuType.Value
                End If
            Next

            Select Case lMenuType
                Case 1 'Table
                    If lMenuTypeEnabled = EventPricing.EventMenuType.All Or lMenuTypeEnabled = EventPricing.EventMenuType.Table Then
                        Return True
                    Else
                        Return False
                    End If
                Case 2
                    If lMenuTypeEnabled = EventPricing.EventMenuType.All Or lMenuTypeEnabled = EventPricing.EventMenuType.CounterService Then
                        Return True
                    Else
                        Return False
                    End If
                Case Else
                    Return False
            End Select


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetActiveEventMenuTypeEnabled")
            Return False
        End Try
    End Function

    Private Sub RecallButtonClicked()
        Try
            ' Loads the orders list with argument 0, then hides order entry so the list is shown
            ' instead.
            ServiceReferences.OrdersListRef.GetOrdersCommand.Execute(0)
            ServiceReferences.MainWindowRef.OrderEntryVisible = False

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RecallButtonClicked")
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors RecallButtonEnabled so the command's enabled state follows that property.
    ''' </summary>
    Private Function RecallButtonCanExecute() As Boolean
        Try
            Return RecallButtonEnabled
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "RecallButtonCanExecute")
            Return False
        End Try
    End Function

    Public Sub SetCurrentGuestsText()
        Try
            ' For guest 2 of 4, this gives TT_GUEST, "2", TT_OF and "4" separated by spaces.
            CurrentGuestText = TT_GUEST + " " + "" & CurrentOrderInfo.CurrentGuestId &
                    " " + TT_OF + " " & CurrentOrderInfo.Guests
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SetCurrentGuestsText")
        End Try
    End Sub

    ''' <summary>
    ''' Keeps one placeholder guest check with GuestID 99999 at the end of the list and selects it,
    ''' so selection lands past the real checks.
    ''' </summary>
    Private Sub SetGuestCheckSelectedItemIndex()
        Try
            'First remove dummy guestcheck
            For Each guestcheck In GuestCheckList
                If guestcheck.GuestID = 99999 Then
                    GuestCheckList.Remove(guestcheck)
                    ' Leaving the loop right after Remove avoids continuing to enumerate a
                    ' collection that has just changed, which would throw. This also means only
                    ' the first placeholder is removed.
                    Exit For
                End If
            Next

            Dim gc As New GuestCheck
            gc.GuestID = 99999
            GuestCheckList.Add(gc)
            ' The placeholder is added last, so its index is always Count - 1; it is selected and
            ' the view is then told to scroll to the bottom.
            GuestCheckSelectedItemIndex = GuestCheckList.IndexOf(gc)

            'force scroll to last guestcheck
            WeakReferenceMessenger.Default.Send(New GuestCheckScrollToBottomMessage())

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SetGuestCheckSelectedItemIndex")
        End Try
    End Sub

End Class
End Namespace
