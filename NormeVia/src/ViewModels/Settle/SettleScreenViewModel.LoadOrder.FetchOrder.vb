' Loads an order for the settle screen and fills the view model and the order with what the screen
' shows: split text, order type details, payments received, balance due, cash discount and credit
' surcharge. The order is fetched first and then filled in inside one With block. When a payment
' method is passed and a balance is due, that method is selected, and cash with autoSettle also
' enters the tendered amount. Any exception is logged and swallowed, so callers always see a
' completed task.
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports CloudClient
Imports HttpClientAPI
Imports Microsoft.VisualBasic


Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
    Inherits BaseViewModel

#Region "Public Async Methods"
    Public Async Function LoadOrder(ByVal orderId As Integer, ByVal currentUserId As Integer, ByVal cashDrawerId As Integer, ByVal quickServe As Boolean, ByVal paymentMethod As Integer, ByVal autoSettle As Boolean, ByVal stayOnOrderEntryScreen As Boolean) As Task
        Try
            ' 1. do this before loadtransactions to recalculate the total due. otherwise the become inconsistent - issue with the post modified code on the sql side, to some significant extent
            Me.LoadPaymentButtonsCurrentUser()

            Me.CurrentOrder = Await Me.HttpClient.LoadOrderToSettle(orderId, Me.VatTax)

            With Me.CurrentOrder

                ' When the archived-recall flag is off, recall stays enabled. When it is on,
                ' recall is enabled only if the order is neither archived nor drawer-reset; a null
                ' flag counts as False.
                Me.RecallButtonEnabled = If(Me._disableArchivedOrderRecall, (Not .Archived.GetValueOrDefault) AndAlso (Not .DrawerReset.GetValueOrDefault), True)

                If .Split > 1 Then
                    Me.SplitEvenCountText = Me.TT_ORDERSPLITINTO & " " & .Split
                    ' For example, a total of 90 split 3 ways shows 30.00 per guest; the Split > 1
                    ' check keeps the division away from zero.
                    Me.SplitEvenBalanceDueText = FormatCurrency(.Total / .Split.Value) & " / " & Me.TT_GUEST
                    Me.SplitEvenVisible = True
                Else
                    Me.SplitEvenVisible = False
                End If

                .SummaryHeaderBackground = "Transparent"
                .CashierUserId = currentUserId
                .CashDrawerId = cashDrawerId
                .QuickServe = quickServe
                .StayOnOrderEntryScreen = stayOnOrderEntryScreen
                .OrderTypeText = (From x In Me.Dataservice.OrderTypes Where x.OrderTypeID = .OrderTypeId Select x.OrderType1).FirstOrDefault()
                ' DefaultIfEmpty(False) gives False when no order type matches, and
                ' GetValueOrDefault turns a null setting into False.
                .AutoPrintReceipt = (From x In Me.Dataservice.OrderTypes Where x.OrderTypeID = .OrderTypeId Select x.AutoPrintReceipt).DefaultIfEmpty(False).FirstOrDefault().GetValueOrDefault
                .OrderTypeIcon = XamlPathOrderTypeIcon(.OrderTypeId.GetValueOrDefault)

                ' Payments are fetched separately by order id; a null id is sent as 0.
                .PaymentsReceived = Await Me.HttpClient.OrderTransactionsTotal(.OrderId.GetValueOrDefault)
                .PaymentsReceivedText = FormatCurrency(.PaymentsReceived)
                .ServerNameText = (From x In Me.Dataservice.Users Where x.UserID = .UserId Select x.FullNameFirstLast).DefaultIfEmpty("").FirstOrDefault()

                ' A balance of zero or less turns off both extra payments and method selection,
                ' which also gates the automatic selection below.
                Me.AdditionalPaymentEnabled = (.BalanceDue > 0)
                Me.PaymentMethodsEnabled = (.BalanceDue > 0)

                If .BalanceDue > 0 Then
                    .SummaryHeaderBackground = "Red"
                    .BalanceDueText = Me.TT_BALANCEDUE & " " & FormatCurrency(.BalanceDue).ToString ' strange bug in forms - that seems to happen from time to time - and then correct its self
                Else
                    .SummaryHeaderBackground = "DarkGreen"
                    .BalanceDueText = Me.TT_NOBALANCEDUE
                End If

                ' Transactions load only after the balance fields are set, so the list reflects
                ' the same order state.
                Await Me.LoadTransactions(0)
                If paymentMethod <> 0 AndAlso Me.PaymentMethodsEnabled Then
                    Await Me.PaymentMethodSelected(paymentMethod)
                    If paymentMethod = Enums.PaymentMethods.Cash And autoSettle Then
                        Me._AmountTenderedText = .BalanceDue
                        ' The tendered amount is preset to the full balance before the number pad
                        ' call, so cash auto-settle pays exactly what is due.
                        Await Me.AmountTenderedNumberPadButtonClicked(100)
                    End If
                End If

                Me.CashDiscountAmount = Await Me.CalculateCashDiscount(.BalanceDue)
                ' The setting is a percentage; for example, a setting of 3 on a 50.00 balance
                ' gives 3 * 0.01 * 50 = 1.50.
                Me.CreditSurchargeAmount = (Await Me.GetNumericSetting("CreditCardProcessingFees") * 0.01) * .BalanceDue

                Dim cashPaymentDiscountApplied As Boolean?
                Dim discount As Boolean = If(cashPaymentDiscountApplied, True)
                If discount AndAlso (Await Me.GetNumericSetting("CashPaymentDiscount") > 0) Then
                    ' The cash line appears only when the CashPaymentDiscount setting is above
                    ' zero.
                    Me.BalanceDueCashDiscount = FormatCurrency(.BalanceDue - Me.CashDiscountAmount) & " " & Me.TT_CASH & " (" & Await Me.GetNumericSetting("CashPaymentDiscount") & "% " & Me.TT_DISCOUNT & " = " & FormatCurrency(Me.CashDiscountAmount) & ")"
                Else
                    Me.BalanceDueCashDiscount = String.Empty
                End If

                Me.UpdateForeignCurrencyOrderTotal()
                Me.PoleDisplayOutput(Me.TT_BALANCEDUE, FormatCurrency(.BalanceDue).ToString, False) ' strange bug in forms - that seems to happen from time to time - and then correct its self

            End With
            ' Raised once after every field is filled, so bindings to CurrentOrder refresh with
            ' the finished values.
            Me.OnPropertyChanged("CurrentOrder")
        Catch ex As Exception
            ' If a call fails partway, CurrentOrder may be only partly filled and no change notice
            ' is raised.
            WriteErrorLog(ex)
        End Try
    End Function
#End Region

End Class
End Namespace
