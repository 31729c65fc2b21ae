' Loads an order for payment on the credit card screen. It records the call's arguments, switches
' to the sale buttons and fetches the order and its payments from the server. It then fills the
' order's display fields from cached order types and users and works out the amount to charge. For
' the Datacap methods it also starts a new request and shows the bar tab presets; otherwise a bar
' tab pre-auth from order entry goes straight to MainButtonClicked(0).
Imports LormeTia
Imports Microsoft.VisualBasic
Imports PosExtensions
Imports PosExtensions.CreditCardHelpers
Imports PosExtensions.Utilities
Imports SettingsHelpers

Namespace ViewModels.CreditCards
Partial Public Class CreditCardsViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    Public Async Function LoadOrder(orderId As Integer, currentUserId As Integer, cashDrawerId As Integer,
                                    quickServe As Boolean, paymentMethod As Integer, autoSettle As Boolean,
                                    stayOnOrderEntryScreen As Boolean, isBarTab As Boolean,
                                    isBarTabPreAuthFromOrderEntryScreen As Boolean) As Task

        Try


            AddGratuityButtonText = If(CCProcessingMethod() = CCTransMethod.Simulator, TT_CAPTURE, TT_ADDTIP)
            ' Every argument of this call is kept together in a new object, replacing the values
            ' from the previous load.
            originalLoadOrderParameters = New OriginalLoadOrderParameters
            With originalLoadOrderParameters
                .OrderId = orderId
                .CurrentUserId = currentUserId
                .CashDrawerId = cashDrawerId
                .QuickServe = quickServe
                .PaymentMethod = paymentMethod
                .AutoSettle = autoSettle
                .StayOnOrderEntryScreen = stayOnOrderEntryScreen
                .IsBarTab = isBarTab
                .IsBarTabPreAuthFromOrderEntryScreen = isBarTabPreAuthFromOrderEntryScreen
            End With

            ManagerButtonsVisible = False
            SaleButtonsVisible = True
            HideAllScreens()

            With Me
                ' Everything in the With block below reads or writes this loaded order, so it must
                ' be fetched first.
                Me.CurrentOrder = Await HttpClient.LoadOrderToSettle(orderId, VatTax)
            End With

            'Pass 'IsBarTAb' as local variable because property gets lost on setting current order
            'replace with a separate bool as a variable
            Me.isBarTab = isBarTab

            With CurrentOrder
                ' A split order shows the split caption and count instead of its id; for example,
                ' Split 3 gives TT_ORDERSPLITINTO followed by " 3".
                .OrderIdText = If(.Split < 2, .OrderId.ToString, TT_ORDERSPLITINTO & " " & .Split)
                .CashierUserId = currentUserId
                ' The summary shows Tax; the settle load works out TaxTotal.
                .Tax = .TaxTotal
                .CashDrawerId = cashDrawerId
                .QuickServe = quickServe
                .StayOnOrderEntryScreen = stayOnOrderEntryScreen
                .OrderTypeText = (From x In Dataservice.OrderTypes Where x.OrderTypeId = .OrderTypeId Select x.OrderType1).FirstOrDefault
                ' If no order type matches, FirstOrDefault yields Nothing and GetValueOrDefault
                ' turns that into False, so the receipt is not auto-printed.
                .AutoPrintReceipt = (From x In Dataservice.OrderTypes Where x.OrderTypeId = .OrderTypeId Select x.AutoPrintReceipt).FirstOrDefault.GetValueOrDefault
                .OrderTypeIcon = XamlPathConstants.XamlPathOrderTypeIcon(.OrderTypeId.GetValueOrDefault)
                .PaymentsReceived = Await HttpClient.OrderTransactionsTotal(.OrderId.GetValueOrDefault)
                .PaymentsReceivedText = Strings.FormatCurrency(.PaymentsReceived)
                ' DefaultIfEmpty puts the placeholder text in place when no cached user matches
                ' the order's UserId.
                .ServerNameText = (From x In Dataservice.Users Where x.UserId = .UserId Select x.FullNameFirstLast).DefaultIfEmpty("server name error").FirstOrDefault

                ' A bar tab charges the full balance due. A split order charges an even share of
                ' the total, rounded to two places; for example, Total 100 with Split 3 gives
                ' 33.33. Otherwise the charge is the balance due.
                ChargeAmount = If(isBarTab = True, .BalanceDue, If(.Split > 1, CDbl(Strings.FormatNumber(.Total / .Split, 2)), .BalanceDue))

                If ccMethod() = CreditCardHelpers.tCCProcessingMethod.DCDirect Or ccMethod() = CreditCardHelpers.tCCProcessingMethod.DatacapWebservice Then
                    DataCapRequest = New DatacapRequest
                    DataCapRequest.IsBarTab = isBarTab
                End If

                SelectedRegularButtonId = -1

                If isBarTabPreAuthFromOrderEntryScreen = True AndAlso Not ccMethod() = CreditCardHelpers.tCCProcessingMethod.DCDirect AndAlso
                    (BarTabPreset1 > 0 Or BarTabPreset2 > 0 Or BarTabPreset3 > 0 Or BarTabPreset4 > 0) Then

                    BarTabPresetsVisible = True
                Else
                    BarTabPresetsVisible = False
                End If

                If ccMethod() = CreditCardHelpers.tCCProcessingMethod.DCDirect Or ccMethod() = CreditCardHelpers.tCCProcessingMethod.DatacapWebservice Then
                    ' This overrides the check above, so for the Datacap methods the presets
                    ' always show. For other methods they show only for a pre-auth from order
                    ' entry when at least one preset is above zero.
                    Me.BarTabPresetsVisible = True
                ElseIf isBarTabPreAuthFromOrderEntryScreen = True Then
                    Await MainButtonClicked(0)
                End If

            End With

        Catch ex As Exception
            ' The failure is only logged, so any fields set before it stay in place.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

End Class

End Namespace
