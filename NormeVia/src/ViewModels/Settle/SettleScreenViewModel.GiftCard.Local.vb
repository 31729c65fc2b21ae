' Looks up a gift card by the entered ID, works out how much of the current order's balance due it
' can cover, and fills the settle screen's amount-tendered and payment-details fields with
' translated labels and the card's status. The card record and its start and current values come
' from separate HttpClient calls. Checks run in a fixed order (not found, disabled by manager, out
' of funds, expired), and the first one that fails sets the header message and the red background.
Imports Welsanex.PosExtensions
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base

Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
    Inherits BaseViewModel

#Region " Verify Gift card Local"

    ''' <summary>
    ''' Returns True only when the card passes every check. The screen properties are set as a side
    ''' effect whether or not the card is valid, so the caller reads both.
    ''' </summary>
    Public Async Function VerifyGiftCardLocal() As Task(Of Boolean)

        Try

            Dim verificationMessage As String = String.Empty
            Dim isDisabled As Boolean = False
            Dim expirationDate As Date = Now
            Dim saleDate As Date = Now
            Dim giftCardFound As Boolean = False
            Dim currentCardValue As Double
            Dim startCardValue As Double
            Dim messageBackground As String = String.Empty
            Dim giftCardMessage As String = String.Empty
            Dim giftCardReturnedStatus As Boolean = True

            Dim expiresMessage As String = String.Empty
            Dim saleMessage As String = String.Empty

            ' Blank or whitespace-only input trims to an empty string, which fails the length test
            ' below.
            Dim tempCardID As String = Trim(Me.IDEnteredText.Trim)

            ' An empty ID returns False before any lookup, so none of the screen properties are
            ' changed.
            If Len(tempCardID) < 1 Then

                verificationMessage = "INVALID CARD ID"
                Return False

            Else

                Me.PaymentDetailsBackground = Me.Dataservice.AppTheme.AppThemeDark.ToString()
                Me.AccountSummaryVisible = True
                verificationMessage = "GIFT CARD STATUS"

                Dim newGiftCard As GiftCard = Await Me.HttpClient.GetGiftCard(tempCardID)

                ' A positive ID marks the card as found. Any other ID is reported as "not found"
                ' below.
                giftCardFound = newGiftCard.GiftCardID > 0

                isDisabled = newGiftCard.Disable.GetValueOrDefault
                ' GetValueOrDefault turns a null Disable into False and a null Expires into the
                ' default Date value, which is earlier than today.
                expirationDate = newGiftCard.Expires.GetValueOrDefault

                expiresMessage = FormatDateTime(expirationDate, vbLongDate)
                saleDate = newGiftCard.TimeDateStamp.Value
                saleMessage = FormatDateTime(saleDate, vbLongDate)

                'this is to check if this is a partial payment
                Dim localCurrentAmount As Double = CurrentOrder.BalanceDue.Value
                'determine the maximum amount that can be applied to the gift card
                currentCardValue = Await Me.HttpClient.GetGiftCardCurrentValueLocal(tempCardID)


                ' The amount offered is the smaller of the balance due and the card value. For
                ' example, a balance of 50 and a card value of 30 gives 30, while a balance of 20
                ' and a card value of 30 gives 20.
                If currentCardValue < localCurrentAmount Then
                    localCurrentAmount = currentCardValue
                End If

                verificationMessage = Await PosExtensions._translations.TranStr(eScreenID.None, "GIFT CARD") + " #" + tempCardID

                AmountTenderedHeaderText = Await PosExtensions._translations.TranStr(eScreenID.None, "GIFT CARD") + " " + Await PosExtensions._translations.TranStr(eScreenID.None, "ID") + " " + Me.IDEnteredText.ToString

                AmountTenderedEnterAmountText = Await PosExtensions._translations.TranStr(eScreenID.None, "ENTER THE AMOUNT") + " (" + Await PosExtensions._translations.TranStr(eScreenID.None, "UP TO") + " " + FormatCurrency(localCurrentAmount).ToString & ")"

                Me.AmountTenderedText = FormatCurrency(localCurrentAmount)

                ' The maximum is stored before the validity checks, so it is set even when the
                ' card turns out to be unusable.
                Me.GiftCardMaximumAmountTendered = localCurrentAmount

                ' The checks are nested, so only the first failing condition sets the message.
                If Not (giftCardFound) Then

                    verificationMessage = Await PosExtensions._translations.TranStr(eScreenID.None, "GIFT CARD NOT FOUND")
                    saleMessage = "-"
                    expiresMessage = "-"
                    giftCardReturnedStatus = False

                Else

                    If isDisabled Then

                        verificationMessage = Await PosExtensions._translations.TranStr(eScreenID.None, "GIFT CARD DISABLED BY MANAGER")
                        giftCardReturnedStatus = False

                    Else
                        ' The current value is fetched again here, and it is this value that
                        ' decides the out-of-funds case.
                        currentCardValue = Await Me.HttpClient.GetGiftCardCurrentValueLocal(tempCardID)

                        ' A zero or negative balance counts as out of funds.
                        If currentCardValue <= 0 Then
                            verificationMessage = Await PosExtensions._translations.TranStr(eScreenID.None, "GIFT CARD OUT OF FUNDS")
                            giftCardReturnedStatus = False
                        Else

                            If Not _giftCardsNeverExpire Then
                                ' Only the date parts are compared, so a card that expires today
                                ' still passes.
                                If expirationDate.Date < Now.Date Then
                                    verificationMessage = Await PosExtensions._translations.TranStr(eScreenID.None, "GIFT CARD EXPIRED")
                                    giftCardReturnedStatus = False
                                End If
                            Else
                                ' When cards never expire, the expiry row shows "NEVER" instead of
                                ' the stored date.
                                expiresMessage = Await PosExtensions._translations.TranStr(eScreenID.None, "NEVER")
                            End If

                        End If

                    End If

                End If

                'now set the return message
                Me.PaymentDetailsHeaderText = verificationMessage


                Me.PaymentDetailsRow1HeaderText = Await PosExtensions._translations.TranStr(eScreenID.None, "CARD ID")
                Me.PaymentDetailsRow1DetailsText = tempCardID


                Me.PaymentDetailsRow2HeaderText = Await PosExtensions._translations.TranStr(eScreenID.None, "PURCHASED")
                Me.PaymentDetailsRow2DetailsText = saleMessage

                Me.PaymentDetailsRow3HeaderText = Await PosExtensions._translations.TranStr(eScreenID.None, "START AMOUNT")
                ' The start amount comes from its own lookup and is used only for display.
                Me.PaymentDetailsRow3DetailsText = FormatCurrency((Await Me.HttpClient.GetGiftCardStartValueLocal(tempCardID)))

                Me.PaymentDetailsRow4HeaderText = Await PosExtensions._translations.TranStr(eScreenID.None, "EXPIRES")
                Me.PaymentDetailsRow4DetailsText = expiresMessage

                Me.PaymentDetailsRow5HeaderText = Await PosExtensions._translations.TranStr(eScreenID.None, "AVAILABLE BALANCE")
                ' The available balance is fetched once more for this row, not reused from the
                ' earlier call.
                Me.PaymentDetailsRow5DetailsText = FormatCurrency((Await Me.HttpClient.GetGiftCardCurrentValueLocal(tempCardID)))

                If giftCardReturnedStatus Then
                    Me.PaymentDetailsBackground = Me.Dataservice.AppTheme.AppThemeDark.ToString()
                Else
                    ' Any failed check turns the details panel red. A card that passes keeps the
                    ' dark theme colour.
                    Me.PaymentDetailsBackground = "Red"
                End If

            End If

            Return giftCardReturnedStatus

        Catch ex As Exception
            ' Any exception, including one from the lookups, is logged and reported as an invalid
            ' card. Properties set before the failure keep their new values.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

#End Region

End Class
End Namespace
