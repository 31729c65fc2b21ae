' Checks an entered loyalty card against the server, fills the payment-details panel with its
' status, and dispatches main-button presses by identifier. VerifyLoyaltyCardLocal reads
' IDEnteredText and fetches the gift card record and loyalty status through HttpClient. From those
' results it sets the tender prompt, the maximum amount that can be tendered, the panel rows and
' the panel background. MainButtonClicked routes each button to keyboard, receipt, filter or
' gift-card actions, choosing the gift-card path from _giftCards.GiftCardMethod(). Both methods
' log any exception and end there.
Imports LormeTia.Enums
Imports PosExtensions
Imports LormeTia
Imports SettingsHelpers
Imports NormeVia.ViewModels.Base
Imports MobileEntities
Imports HttpClientAPI
Imports Microsoft.VisualBasic

Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
    Inherits BaseViewModel
    ''' <summary>
    ''' Returns True only when a card record is found, is not disabled, has funds left and, unless
    ''' gift cards never expire, has not passed its expiry date; any exception yields False.
    ''' </summary>
    Private Async Function VerifyLoyaltyCardLocal(Optional ByVal AlreadyVerified As Boolean = False) As Task(Of Boolean)
        Try
            Dim headerText = String.Empty
            Dim disabled = False
            Dim expires = Now
            Dim timeDateStamp = Now
            Dim cardid = String.Empty
            Dim foundcard = False

            Dim mark As String = String.Empty
            Dim message As String = String.Empty
            Dim cardValid = True
            Dim LoyaltyName As String = String.Empty
            Dim LoyaltyMessage As String = String.Empty

            ' Resets the status so a previous card's figures are not kept if this check ends
            ' early.
            LoyaltyCardInfo = New LoyaltyCard()

            ' Trimming makes an all-space id count as empty, so it returns False before any server
            ' call.
            cardid = IDEnteredText.Trim
            ' Verify Cardid is not null and is vaild

            If Len(cardid) < 1 Then
                headerText = "INVALID CARD ID"
                Return False
            End If

            PaymentDetailsBackground = Dataservice.AppTheme.AppThemeDark.ToString
            AccountSummaryVisible = True
            headerText = "LOYALTY CARD STATUS"
            Dim giftCard = Await HttpClient.GetGiftCard(cardid)
            ' A record with GiftCardID 0 counts as not found, the same as Nothing.
            foundcard = giftCard IsNot Nothing AndAlso giftCard.GiftCardID <> 0
            ' With no record, the card counts as disabled, and the expiry and time stamp fall back
            ' to the current time.
            disabled = If(giftCard?.Disable, True)
            expires = If(giftCard?.Expires, Now)
            Dim expirationString = FormatDateTime(expires, DateFormat.ShortDate)
            timeDateStamp = If(giftCard?.TimeDateStamp, Now)
            Dim timeStampString = FormatDateTime(timeDateStamp, DateFormat.ShortDate)

            ' Uses the record's GiftCardID, or 0 when no record came back, so the status call runs
            ' even for unknown cards.
            LoyaltyCardInfo = Await Me.HttpClient.LoyaltyCardStatus(eLoyaltyCardMethod.SVS,
                                                                    LoyaltyCardAmountBonus,
                                                                    If(giftCard?.GiftCardID, 0),
                                                                    VatTax)
            ' The tender limit is the smaller of the balance due and the available funds: a 30.00
            ' balance with 100 accrued and 80 redeemed gives a limit of 20.00.
            Dim total As Double = CurrentOrder.BalanceDue.Value
            Dim moneyAvailable As Double = (LoyaltyCardInfo.MoneyAccrued - LoyaltyCardInfo.MoneyRedeemed).Value
            If moneyAvailable < total Then
                total = moneyAvailable
            End If
            headerText = TT_LOYALTYCARD & " #" & cardid
            AmountTenderedHeaderText = TT_LOYALTYCARD & " ID " & IDEnteredText.ToString
            AmountTenderedEnterAmountText = TT_ENTERTHEAMOUNT & " (" & TT_UPTO & " " & FormatCurrency(total).ToString & ")"
            LoyaltyCardMaximumAmountTendered = total

            ' Select Case True takes only the first true case, so a missing card is reported ahead
            ' of disabled, out-of-funds or expiry reasons.
            Select Case True
                Case Not foundcard
                    headerText = TT_CARDNOTFOUND
                    cardValid = False
                Case disabled
                    headerText = TT_DISABLED
                    cardValid = False
                Case LoyaltyCardInfo.MoneyAccrued - LoyaltyCardInfo.MoneyRedeemed <= 0
                    headerText = TT_LOYALTYCARDOUTOFFUNDS
                    cardValid = False
                ' Only dates are compared, so a card expiring today is still valid.
                Case Not _giftCardsNeverExpire
                    headerText = FormatDateTime(expires, DateFormat.ShortDate)
                    If expires.Date < Now.Date Then
                        headerText = TT_EXPIRED & " " & FormatDateTime(expires, DateFormat.ShortDate)
                        cardValid = False
                    End If
                Case Else
                    Dim d = TT_NEVER
            End Select

            PaymentDetailsHeaderText = headerText
            PaymentDetailsRow1HeaderText = TT_CARDID
            PaymentDetailsRow1DetailsText = cardid
            PaymentDetailsRow2HeaderText = TT_ISSUED
            PaymentDetailsRow2DetailsText = FormatDateTime(LoyaltyCardInfo.DateIssued.Value, DateFormat.ShortDate)
            PaymentDetailsRow3HeaderText = TT_ACCRUED
            PaymentDetailsRow3DetailsText = FormatCurrency(LoyaltyCardInfo.MoneyAccrued)
            PaymentDetailsRow4HeaderText = TT_REDEEMED
            PaymentDetailsRow4DetailsText = FormatCurrency(LoyaltyCardInfo.MoneyRedeemed)
            PaymentDetailsRow5HeaderText = TT_AVAILABLEBALANCE
            PaymentDetailsRow5DetailsText = FormatCurrency(LoyaltyCardInfo.MoneyAccrued - LoyaltyCardInfo.MoneyRedeemed)

            ' Invalid cards get a red panel; valid ones keep the dark theme set before the
            ' lookups.
            If cardValid Then
                PaymentDetailsBackground = Dataservice.AppTheme.AppThemeDark.ToString
            Else
                PaymentDetailsBackground = "Red"
            End If

            Return cardValid
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

            Return False
        End Try
    End Function

    Private Async Function MainButtonClicked(ByVal buttonId As String) As Task
        Try
            ' Upper-casing makes matching case-insensitive; unknown ids do nothing.
            Select Case buttonId.ToUpper
                Case "HIDEPLEASEWAIT"
                    PleaseWaitVisible = False
                Case "CUSTOMERACCOUNTSKEYBOARD"
                    ShowKeyboard(eOnScreenKeyboardType.CustomerAccountsFilter, "ENTER TEXT TO FILTER THE LIST", 50, "", "", 0, False)
                Case "GIFTCARDKEYBOARDENTRY"
                    If _giftCards.GiftCardMethod() = eGiftCardMethod.GIFTePay Then
                    ElseIf _giftCards.GiftCardMethod() = eGiftCardMethod.Cloud Then
                    End If
                Case "GIFTCARDSWIPE"
                    If _giftCards.GiftCardMethod() = eGiftCardMethod.GIFTePay Then
                    ElseIf _giftCards.GiftCardMethod() = eGiftCardMethod.Cloud Then
                    End If
                ' Cancelling method selection and trying again both restart the flow.
                Case "GIFTCARDSELECTMETHODCANCEL", "GIFTCARDTRYAGAIN"
                    StartOver()
                Case "PRINTRECEIPT"
                    ' Uses order id 0 when the current order has none.
                    Await PrintCustomerReceipt(CurrentOrder.OrderId.GetValueOrDefault, False, False, False, False, False, "", False)
                Case "CLEARCUSTOMERACCOUNTFILTERTEXT"
                    CustomerAccountsFilterText = String.Empty
                Case "PRINTSTATUS"
                    ' Status printing follows the configured gift-card method; any other method
                    ' prints nothing.
                    If _giftCards.GiftCardMethod() = eGiftCardMethod.GIFTePay Then
                        GIFTePayPrintStatus()
                    ElseIf _giftCards.GiftCardMethod() = eGiftCardMethod.Cloud Then
                        Await PrintGiftCardCloud()
                    End If
                Case "GIFTCARDVOID"
                    If _giftCards.GiftCardMethod() = eGiftCardMethod.GIFTePay Then
                    ElseIf _giftCards.GiftCardMethod() = eGiftCardMethod.Cloud Then
                    End If
            End Select
        Catch ex As Exception
            ' Errors are logged here and not passed to the caller.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
