Imports Welsanex.Emv.Core.Desktop
Imports Welsanex.Emv.Core.Desktop.WelsanexOrderTraxEntities
Imports LormeTia
Imports CloudClient
Imports CommunityToolkit.Mvvm.Messaging
Imports HttpClientAPI
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic
Imports PosExtensions
Imports SettingsHelpers
Imports Xamarin.Essentials
Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits ViewModels.Base.BaseViewModel

    ''' <summary>
    ''' Button ids: "100" commits, "99" clears, "88" closes the pad, and any other id is treated as
    ''' a digit.
    ''' </summary>
    Private Async Function PriceChangeNumberPadButtonClicked(buttonId As String) As Task
        Try
            PriceChangeErrorVisible = False
            Select Case buttonId
                Case "100"
                    If IsNumeric(PriceChangeText) Then
                        ' The price and the approving user are set together, and totals are
                        ' recomputed before the pad closes.
                        SelectedOrderItem.PriceEach = CDbl(PriceChangeText)
                        SelectedOrderItem.PriceChangeUserId = CurrentUser.UserId
                        PriceChangeVisible = False
                        GetTotals(CurrentOrderInfo, GuestCheckList)
                        WeakReferenceMessenger.Default.Send(New StandardMessages.XamarinPopAsyncMessage)
                        PriceChangeText = ""
                    Else
                        PriceChangeErrorVisible = True
                        ' Leaves the pad open with the error shown, so the entry can be corrected.
                        Exit Try
                    End If

                Case "99"
                    PriceChangeText = String.Empty
                    OnPropertyChanged("PriceChangeText")
                Case "88"
                    Await MenuCategorySelected(SelectedMenuCategoryId)
                    PriceChangeVisible = False
                Case Else
                    Dim newText As String = String.Empty
                    If Len(_PriceChangeText) < NumberPadInputLimit Then
                        ' The digit is passed as its character code to CurrencyField, so "7"
                        ' becomes 55.
                        newText = PriceChangeText & buttonId.ToString
                        PriceChangeText = _settleScreenClasses.CurrencyField(newText, CInt(buttonId) + &H30, False)
                    End If
                    OnPropertyChanged("PriceChangeText")
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Returns True when there is nothing to do or the discount step finished; False only after a
    ''' logged exception.
    ''' </summary>
    Private Async Function MandatoryBeverageSelected() As Task(Of Boolean)
        Dim result As Boolean = False
        Try


            ' The beverage discount is only considered once some check is out for food.
            If Not GuestCheckList.Any(Function(z) z.SendState = SendState.OutForFood) Then
                Return True
            End If

            Dim highestAmount As Double = 0.0
            Dim highestAmountCheck As GuestCheck


            For Each gc In GuestCheckList
                For Each li In gc.OrderItems
                    ' Add-on lines are skipped. The strict comparison keeps the first check found
                    ' on ties, and zero-priced beverages never qualify.
                    If li.AddOnItem = False And li.MinorGroupId = MandatoryBeverageCatId Then
                        If li.PriceEach > highestAmount Then
                            highestAmount = li.PriceEach
                            highestAmountCheck = gc
                        End If

                    End If
                Next
            Next
            If Not highestAmountCheck Is Nothing Then
                ' The flag is set whether or not a saving results, so each check is priced at most
                ' once.
                If Not highestAmountCheck.BevDiscountApplied Then
                    Dim bestPrice = Await CurrentEnterprise.GetBevDiscountPrice(CurrentOrderInfo, highestAmount)
                    ' The discount goes on the newest beverage line of that check, which may not
                    ' be the priciest line.
                    Dim lastBev = highestAmountCheck.OrderItems.OrderByDescending(Function(o) o.TicketDetailsId).FirstOrDefault(Function(z) z.MinorGroupId = MandatoryBeverageCatId)
                    If bestPrice < highestAmount Then

                        ' For a highest price of 5.00 and a best price of 3.50, the discount is
                        ' 1.50.
                        lastBev.BevDiscountAmount = highestAmount - bestPrice
                        lastBev.BevDiscountText = BevDiscountText
                        highestAmountCheck.BevDiscountApplied = True
                    Else
                        lastBev.BevDiscountAmount = 0.0
                        lastBev.BevDiscountText = String.Empty
                        highestAmountCheck.BevDiscountApplied = True
                    End If

                End If
            End If
            Return True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' New orders create guest one and return early, skipping the pod, key-value and tender steps
    ''' below.
    ''' </summary>
    Public Async Function InitialSetup() As Task(Of Boolean)
        Try
            Dim SkipIpadChecks As Boolean = False
            If CurrentOrderInfo.OrderId > 0 Then
                If CurrentOrderInfo.OrderType = 1 Then

                    CurrentGuest = 1
                    Dim guestCheckID As Integer = 0
                    If GuestCheckList.Count > 0 Then
                        ' Guests are numbered from 1 and the list is indexed from 0.
                        guestCheckID = GuestCheckList.Item(CurrentGuest - 1).GuestCheckId
                        For Each menuCategory In MajorMenu
                            If menuCategory.MenuCategoryId = SelectedMenuCategoryId Then
                                menuCategory.IsSelected = False
                            End If
                        Next

                        ' The selected category id is taken from a guest check id, so categories
                        ' here are keyed by guest check.
                        SelectedMenuCategoryId = GuestCheckList.FirstOrDefault(Function(o) o.GuestCheckId = guestCheckID).GuestCheckId
                        Dim selectedMenuCategory As MenuCategory = MajorMenu.FirstOrDefault(Function(o) o.MenuCategoryId = SelectedMenuCategoryId)
                        selectedMenuCategory.IsSelected = True
                    Else
                        SelectedMenuCategoryId = Nothing
                    End If
                    GetTotals(CurrentOrderInfo, GuestCheckList)
                    SetupPaymentStatusView(CurrentOrderInfo, 1)
                    Await MenuCategorySelected(SelectedMenuCategoryId)
                    SkipIpadChecks = True

                End If

            Else
                NewGuest()
                CurrentGuest = 1
                GuestCheckList(0).AddedSeat = False
                CurrentGuest = 1
                SelectedMenuCategoryId = GuestCheckList(0).GuestCheckId
                Await MenuCategorySelected(SelectedMenuCategoryId)
                Return True
            End If
            ' The pod call is sent only if the order was neither called nor accepted, and never
            ' for user 1000.
            If EnablePodScreen AndAlso CurrentOrderInfo.PodCalled = False AndAlso CurrentOrderInfo.PickUpAccepted = False AndAlso Not CurrentOrderInfo.UserId = 1000 Then
                Dim parameterList As New List(Of String)

                parameterList.Add(CommandNames.PODCALLED)
                parameterList.Add(CurrentOrderInfo.OrderId)
                ApiCommunications.SendParameters(parameterList)
            End If
            If CurrentOrderInfo.UserId = 1000 Then
                Await CloudKVStoreUtils.SetValueAsync("PosPaidOrderId", CurrentOrderInfo.OrderId)
            End If
            If Not CurrentOrderInfo.SeatingChartId = 0 And CurrentOrderInfo.PaidAmount = 0 Then
                ' The key joins location and table, for example "12-7-PosPaidOrderId".
                Await CloudKVStoreUtils.SetValueAsync(CurrentOrderInfo.LocationId & "-" & CurrentOrderInfo.SeatingChartId & "-PosPaidOrderId", CurrentOrderInfo.OrderId)
            End If
            ' The tender list is loaded once and reused afterwards.
            If TenderList Is Nothing Then
                Await PopulateTenderList()
            End If

            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' LineItemDiscountMethod 0 means a fixed amount and 1 means a percentage.
    ''' </summary>
    Private Async Function LineItemDiscountClicked(buttonId As String) As Task
        Try
            Select Case buttonId
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                    If LineItemDiscountMethod = 0 Then
                        If Len(LineItemDiscountAmountText) < NumberPadInputLimit Then
                            Dim newText As String = LineItemDiscountAmountText & buttonId
                            LineItemDiscountAmountText = _settleScreenClasses.CurrencyField(newText, CInt(buttonId) + &H30, True)
                        End If
                        ' A fixed discount is capped at the item's total price, which includes
                        ' modifiers only when that setting is on.
                        Dim maximumLineDiscount = Me.GetSelectedOrderItemTotalPrice(lineItemDiscountsIncludeModifiers, SelectedOrderItem.OrderItemGuid)
                        If LineItemDiscountAmountText > maximumLineDiscount Then
                            LineItemDiscountAmountText = maximumLineDiscount.ToString
                        End If
                    ElseIf If(IsNumeric(LineItemDiscountAmountText), CDbl(LineItemDiscountAmountText), 0) < lineItemDiscountsMaximumPercentage Then

                        ' Digits are accepted only while the value is below the maximum, and the
                        ' result is clamped. With a maximum of 50, typing 6 then 0 gives 50.
                        Dim newText As String = LineItemDiscountAmountText & buttonId
                        LineItemDiscountAmountText = If(fractionalPercentageDiscounts, _settleScreenClasses.CurrencyField(newText, CInt(buttonId) + &H30, True), LineItemDiscountAmountText & buttonId)
                        If If(IsNumeric(LineItemDiscountAmountText), CDbl(LineItemDiscountAmountText), 0) > lineItemDiscountsMaximumPercentage Then
                            LineItemDiscountAmountText = lineItemDiscountsMaximumPercentage.ToString
                        End If
                    End If
                Case "99"
                    LineItemDiscountAmountText = String.Empty

                Case "100"
                    Dim amt As String = Replace(LineItemDiscountAmountText, "%", String.Empty)

                    If IsNumeric(amt) Then
                        ' A percentage becomes an amount: 15% of 20.00 is 3.00. The entered
                        ' figure, here 15, is kept as the value.
                        SelectedOrderItem.LineItemDiscountAmount = If(LineItemDiscountMethod = 0, CDbl(amt), CDbl(amt) * Me.GetSelectedOrderItemTotalPrice(lineItemDiscountsIncludeModifiers, SelectedOrderItem.OrderItemGuid) * 0.01)
                        SelectedOrderItem.LineItemDiscountValue = CDbl(amt)
                        SelectedOrderItem.LineItemDiscountType = LineItemDiscountMethod
                        SelectedOrderItem.LineItemDiscountText = If(LineItemDiscountMethod = 0, TT_FIXEDDISCOUNT, amt & "% " & TT_DISCOUNT)
                        SelectedOrderItem.LineDiscountUserId = CurrentUser.UserId
                        LineItemDiscountAmountText = String.Empty
                        LineItemDiscountVisible = False
                        GetTotals(CurrentOrderInfo, GuestCheckList)
                        WeakReferenceMessenger.Default.Send(New StandardMessages.XamarinPopAsyncMessage)
                    Else
                        DiscountErrorVisible = True
                        ' The discount panel stays open with the error shown.
                        Exit Try
                    End If
                Case "FIXED"
                    ' The text is cleared so a figure entered for one method is not read as the
                    ' other.
                    LineItemDiscountMethod = 0
                    LineItemDiscountAmountText = String.Empty
                Case "PERCENTAGE"
                    LineItemDiscountMethod = 1
                    LineItemDiscountAmountText = String.Empty
                Case "LINEITEMDISCOUNTSHIDE"
                    Await MenuCategorySelected(SelectedMenuCategoryId)
                    LineItemDiscountVisible = False
                Case "CLEAR"

                    ' Every discount field is reset and the totals are recomputed before the menu
                    ' is shown again.
                    SelectedOrderItem.LineItemDiscountAmount = 0
                    SelectedOrderItem.LineItemDiscountValue = 0
                    SelectedOrderItem.LineItemDiscountType = 0
                    SelectedOrderItem.LineItemDiscountText = String.Empty
                    LineItemDiscountAmountText = String.Empty
                    LineItemDiscountVisible = False

                    GetTotals(CurrentOrderInfo, GuestCheckList)
                    Await MenuCategorySelected(SelectedMenuCategoryId)
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
