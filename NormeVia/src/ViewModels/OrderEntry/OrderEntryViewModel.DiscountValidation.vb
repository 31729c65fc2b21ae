' Exposes the guest-check list and its selected entry as change-notifying properties, and decides
' whether a discount may be applied to the current order. The validator reads the discount catalog
' (DiscountsAllList), the discounts already on the order (DiscountsCurrentList) and
' CurrentOrderInfo. It tests weekday, per-order count, date window, time window, order minimum and
' order type in that sequence, and stops at the first failure. Each failure text goes into
' DiscountErrorDescription, and for SKU scans it is also sent as an error notification through the
' weak-reference messenger. Any exception is logged and counts as a rejection.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports CloudClient
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions
Imports PosExtensions.Utilities
Imports PosHardwareLibraries
Imports SettingsHelpers
Imports DataAccess
Imports LormeTia.HttpClientEntities
Imports Microsoft.VisualBasic

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel

#Region "Table Top Properties"



    ''' <summary>
    ''' ObservableCollection does not override Equals, so the guard compares references: assigning
    ''' the same instance raises nothing. Changes to the items inside are announced by the
    ''' collection itself, not through this property.
    ''' </summary>
    Public Property SimpleGuestCheck As ObservableCollection(Of SimpleGuestCheckInfo)
        Get
            Return _SimpleGuestCheck
        End Get
        Set(value As ObservableCollection(Of SimpleGuestCheckInfo))
            If Object.Equals(_SimpleGuestCheck, value) Then Return

            _SimpleGuestCheck = value
            OnPropertyChanged(NameOf(SimpleGuestCheck))
        End Set
    End Property

    ''' <summary>
    ''' An assignment that Object.Equals treats as equal to the current value is ignored, so
    ''' bindings get no redundant PropertyChanged.
    ''' </summary>
    Public Property SelectedSimpleGuestCheckInfo As SimpleGuestCheckInfo
        Get
            Return _SelectedSimpleGuestCheckInfo
        End Get
        Set(value As SimpleGuestCheckInfo)
            If Object.Equals(_SelectedSimpleGuestCheckInfo, value) Then Return

            _SelectedSimpleGuestCheckInfo = value
            OnPropertyChanged(NameOf(SelectedSimpleGuestCheckInfo))
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Returns True when the discount may be applied. alreadyOnList marks a re-check of a discount
    ''' already on the order and skips only the identical-count limit. isSkuScan decides whether
    ''' failures are also pushed as notifications. Callers otherwise read DiscountErrorDescription
    ''' after a False.
    ''' </summary>
    Private Function DiscountValidateSelected(ByVal discountId As Integer, ByVal alreadyOnList As Boolean, ByVal Optional isSkuScan As Boolean = False) As Boolean

        Try

            ' Cleared first so a True result never carries a stale message from an earlier check.
            DiscountErrorDescription = String.Empty

            'Ok for Manual Amount Discount and Coupon Price Change
            If (discountId = 99999 Or discountId = 88888) Then Return True

            ' An id missing from DiscountsAllList gives Nothing. The member access below then
            ' throws, and the Catch turns that into False.
            Dim discount = DiscountsAllList.Where(Function(d) d.DiscountId = discountId).FirstOrDefault
            Dim discountMinOrder As Double

            ' Round-tripping through ToShortDateString drops the time of day, so dates compare by
            ' calendar day. A start of 10:00 today still counts as started at 08:00 today. A null
            ' StartDate or EndDate throws on .Value and ends in the Catch.
            Dim currentDate As Date = Now.ToShortDateString
            Dim beginDate As Date = discount.StartDate.Value.ToShortDateString
            Dim endDate As Date = discount.EndDate.Value.ToShortDateString
            ' A null time becomes midnight (zero). Two null times are therefore equal, and the
            ' time check below is skipped.
            Dim beginTime As TimeSpan = discount.StartTime.GetValueOrDefault.TimeOfDay
            Dim endTime As TimeSpan = discount.EndTime.GetValueOrDefault.TimeOfDay

            'Check Day(s) Valid
            'Sunday
            If Weekday(Now, FirstDayOfWeek.Sunday) = 1 Then
                ' Weekday with Sunday as the first day numbers Sunday 1 through Saturday 7,
                ' matching the Day1 to Day7 flags checked in each branch.
                If Not discount.Day1 Then
                    ' The day name is uppercased and appended after TT_NOTVALIDON, for example
                    ' giving "... WEDNESDAY".
                    DiscountErrorDescription = TT_NOTVALIDON & " " & WeekdayName(Weekday(Now, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).ToUpper
                    ' Only the scan path broadcasts. For other callers the message stays in
                    ' DiscountErrorDescription for them to show.
                    If isSkuScan Then WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = DiscountErrorDescription, .MessageType = NotificationMessageType.Error, .Title = "Discount Error"})
                    Return False
                End If

                'Monday
            ElseIf Weekday(Now, FirstDayOfWeek.Sunday) = 2 Then
                If Not discount.Day2 Then
                    DiscountErrorDescription = TT_NOTVALIDON & " " & WeekdayName(Weekday(Now, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).ToUpper
                    If isSkuScan Then WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = DiscountErrorDescription, .MessageType = NotificationMessageType.Error, .Title = "Discount Error"})
                    Return False
                End If

                'Tuesday
            ElseIf Weekday(Now, FirstDayOfWeek.Sunday) = 3 Then
                If Not discount.Day3 Then
                    DiscountErrorDescription = TT_NOTVALIDON & " " & WeekdayName(Weekday(Now, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).ToUpper
                    If isSkuScan Then WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = DiscountErrorDescription, .MessageType = NotificationMessageType.Error, .Title = "Discount Error"})
                    Return False
                End If

                'Wednesday
            ElseIf Weekday(Now, FirstDayOfWeek.Sunday) = 4 Then
                If Not discount.Day4 Then
                    DiscountErrorDescription = TT_NOTVALIDON & " " & WeekdayName(Weekday(Now, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).ToUpper
                    If isSkuScan Then WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = DiscountErrorDescription, .MessageType = NotificationMessageType.Error, .Title = "Discount Error"})
                    Return False
                End If

                'Thursday
            ElseIf Weekday(Now, FirstDayOfWeek.Sunday) = 5 Then
                If Not discount.Day5 Then
                    DiscountErrorDescription = TT_NOTVALIDON & " " & WeekdayName(Weekday(Now, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).ToUpper
                    If isSkuScan Then WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = DiscountErrorDescription, .MessageType = NotificationMessageType.Error, .Title = "Discount Error"})
                    Return False
                End If

                'Friday
            ElseIf Weekday(Now, FirstDayOfWeek.Sunday) = 6 Then
                If Not discount.Day6 Then
                    DiscountErrorDescription = TT_NOTVALIDON & " " & WeekdayName(Weekday(Now, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).ToUpper
                    If isSkuScan Then WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = DiscountErrorDescription, .MessageType = NotificationMessageType.Error, .Title = "Discount Error"})
                    Return False
                End If

                'Saturday
            ElseIf Weekday(Now, FirstDayOfWeek.Sunday) = 7 Then
                If Not discount.Day7 Then
                    DiscountErrorDescription = TT_NOTVALIDON & " " & WeekdayName(Weekday(Now, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday).ToUpper
                    If isSkuScan Then WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = DiscountErrorDescription, .MessageType = NotificationMessageType.Error, .Title = "Discount Error"})
                    Return False
                End If

            End If

            'Check Identical Discounts Per Order
            Dim identicalOrMaxQty = 0
            ' Counts how many copies of this discount are already on the order.
            For Each selected In DiscountsCurrentList
                If selected.DiscountId = discountId Then
                    identicalOrMaxQty += 1
                End If
            Next
            ' A re-check of a listed discount must not count itself against the limit, so the
            ' limit applies only to new additions.
            If Not alreadyOnList Then
                If identicalOrMaxQty > 0 Then
                    ' With a limit of 2 and two copies present, 2 >= 2 rejects with "LIMIT 2 PER
                    ' ORDER", while one copy present allows it. With no copies present the count
                    ' is 0 and this test never runs, so a first copy always passes.
                    If identicalOrMaxQty >= discount.IdenticalDiscountsPerTicket Then
                        DiscountErrorDescription = "LIMIT " & discount.IdenticalDiscountsPerTicket & " PER ORDER"
                        If isSkuScan Then WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = DiscountErrorDescription, .MessageType = NotificationMessageType.Error, .Title = "Discount Error"})
                        Return False
                    End If

                End If
            End If

            'Check Date
            If beginDate <> endDate Then
                ' The whole date test runs only when start and end differ; equal dates mean no
                ' date window. Example: a window of 3/1 to 3/31 checked on 4/2 fails here with
                ' "DISCOUNT EXPIRED ON 3/31/…".
                If beginDate > currentDate Then
                    DiscountErrorDescription = "DISCOUNT STARTS ON " & FormatDateTime(beginDate, DateFormat.ShortDate)
                    If isSkuScan Then WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = DiscountErrorDescription, .MessageType = NotificationMessageType.Error, .Title = "Discount Error"})
                    Return False
                ElseIf currentDate > endDate Then
                    DiscountErrorDescription = "DISCOUNT EXPIRED ON " & FormatDateTime(endDate, DateFormat.ShortDate)
                    If isSkuScan Then WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = DiscountErrorDescription, .MessageType = NotificationMessageType.Error, .Title = "Discount Error"})
                    Return False
                End If
            End If

            'Check Time
            If discount.RestrictTime Then
                ' Equal start and end times disable the restriction even when RestrictTime is set.
                If beginTime <> endTime Then
                    If Not MiscUtilities.IsInTimeRange(beginTime, endTime) Then
                        ' Both times are laid onto today's date only for display, so 11:00 and
                        ' 14:00 read "11:00 AM AND 2:00 PM".
                        DiscountErrorDescription = "DISCOUNT ONLY VALID FROM " & Format(Today.Add(beginTime), "h:mm tt") & " AND " & Format(Today.Add(endTime), "h:mm tt")
                        If isSkuScan Then WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = DiscountErrorDescription, .MessageType = NotificationMessageType.Error, .Title = "Discount Error"})
                        Return False
                    End If
                End If

            End If

            'Check Order Minimum Subtotal
            If Me.discountOrderMinimumBasedOnSubtotalOnly Or VatTax Then
                ' Subtotal mode leaves tax out. It uses .Value, so a null amount throws and the
                ' discount is rejected through the Catch. Example: subtotal 20 plus delivery 3
                ' gives 23, which fails a 25 minimum.
                With CurrentOrderInfo
                    discountMinOrder = .Subtotal.Value + .DeliveryCharge.Value + .SurchargeAmount.Value + .GratuityAmount.Value
                End With
                If discount.OrderMinimum > discountMinOrder Then
                    DiscountErrorDescription = "MINIMUM ORDER SUBTOTAL " + FormatCurrency(discount.OrderMinimum) + " REQUIRED"
                    If isSkuScan Then WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = DiscountErrorDescription, .MessageType = NotificationMessageType.Error, .Title = "Discount Error"})
                    Return False
                End If
            Else
                'Check Order Minimum
                With CurrentOrderInfo
                    ' Total mode adds tax and treats null amounts as 0. Example: 20 + 3 + 0 + 0 +
                    ' 1.84 tax gives 24.84, still below a 25 minimum, so the discount is rejected.
                    discountMinOrder = .Subtotal.GetValueOrDefault + .DeliveryCharge.GetValueOrDefault + .SurchargeAmount.GetValueOrDefault + .GratuityAmount.GetValueOrDefault + .TaxTotal.GetValueOrDefault
                End With
                If discount.OrderMinimum > discountMinOrder Then
                    DiscountErrorDescription = "MINIMUM ORDER TOTAL " + FormatCurrency(discount.OrderMinimum) + " REQUIRED"
                    If isSkuScan Then WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = DiscountErrorDescription, .MessageType = NotificationMessageType.Error, .Title = "Discount Error"})
                    Return False
                End If

            End If

            'Check OrderType
            If discount.OrderTypeId <> Nothing Then

                ' A discount whose OrderTypeId is Nothing passes this check for every order type;
                ' otherwise it must match the order's type exactly.
                If discount.OrderTypeId <> CurrentOrderInfo.OrderTypeId Then
                    ' The matching order type is looked up only to name it in the message. If it
                    ' is not found, accessing OrderType1 throws and the result is False.
                    Dim discountOrderType = Dataservice.OrderTypes.Where(Function(o) o.OrderTypeId = discount.OrderTypeId).FirstOrDefault
                    DiscountErrorDescription = "DISCOUNT ONLY VALID FOR " + discountOrderType.OrderType1 + " ORDERS"
                    If isSkuScan Then WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = DiscountErrorDescription, .MessageType = NotificationMessageType.Error, .Title = "Discount Error"})
                    Return False
                End If
            End If


            ' Reached only when every check above has passed.
            Return True

        Catch ex As Exception
            ' Exceptions are logged and reported as a plain rejection. DiscountErrorDescription
            ' can be left empty here when the throw happens before a message is set.
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

End Class
End Namespace
