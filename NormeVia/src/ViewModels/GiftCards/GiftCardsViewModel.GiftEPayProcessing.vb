' Handles GIFTePay gift card work in the gift card view model: building transaction requests,
' copying cloud card data into a local GiftCard for display, and showing a processor response
' before saving approved results. ProcessGiftEPay builds its request from RandomInvoiceNumber, the
' typed amount and an optional server log entry. ShowGiftEPayResponse fills the bound STATUS to
' BALANCE label and value pairs and chooses a save routine based on the view model's current
' _GiftEPayTranCode. Every method here catches its own exceptions and sends them to WriteErrorLog
' instead of rethrowing.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers
Imports PosExtensions
Imports Microsoft.VisualBasic

Namespace ViewModels.GiftCards
Partial Public Class GiftCardsViewModel
    Inherits BaseViewModel


    ''' <summary>
    ''' A random invoice number, 1 to 999999, for a new GIFTePay request; the server log keeps it
    ''' as an integer.
    ''' </summary>
    Private Function RandomInvoiceNumber() As Integer
        Try
            ' The upper bound of Next is exclusive, which caps the value at six digits.
            Return Random.Shared.Next(1, 1000000)
        Catch ex As Exception
            ' On failure the error is logged and 1 is returned, so callers still get a positive
            ' invoice number.
            WriteErrorLog(ex)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Builds a GIFTePayRequest. The transaction code decides where the amount comes from, and a
    ''' log entry, when given, supplies identifiers that tie the request to an earlier transaction.
    ''' </summary>
    Private Async Function ProcessGiftEPay(isSwiped As Boolean, tranCode As eGIFTePayTranCode, Optional giftCardServerLogEntry As GiftCardServerLog = Nothing) As Task
        Try
            Dim request As New GIFTePayRequest

            request.IsSwiped = isSwiped
            request.TranCode = tranCode
            request.OperatorID = CurrentUser.UserId.ToString

            ' Activate, refund and balance requests carry no purchase amount, so "0" is sent.
            If tranCode = eGIFTePayTranCode.ACTIVATE Or tranCode = eGIFTePayTranCode.REFUND Or tranCode = eGIFTePayTranCode.BALANCE Then
                request.AmountPurchase = "0"
            ElseIf tranCode = eGIFTePayTranCode.VOID_SALE Or tranCode = eGIFTePayTranCode.VOID_RELOAD Then
                ' Voids reuse the logged amount. If no log entry is passed here, the exception is
                ' caught and logged, and the wait indicator is cleared.
                request.AmountPurchase = FormatNumber(giftCardServerLogEntry.Amount, 2)
            Else
                ' Other codes parse the typed amount. For example, "12.5" becomes "12.50".
                ' Non-numeric text throws in CDbl and is handled by the Catch.
                request.AmountPurchase = FormatNumber(CDbl(AmountText), 2)
            End If

            ' By default the reference number is the same random value as the invoice number.
            request.InvoiceNo = RandomInvoiceNumber.ToString
            request.RefNo = request.InvoiceNo

            ' A log entry replaces the random numbers with the original ones. A missing InvNo
            ' becomes "0" through GetValueOrDefault.
            If giftCardServerLogEntry IsNot Nothing Then
                request.AuthCode = giftCardServerLogEntry.AuthCode
                request.InvoiceNo = giftCardServerLogEntry.InvNo.GetValueOrDefault.ToString
                request.RefNo = giftCardServerLogEntry.RefNo
            End If

            request = Nothing
            ' The wait indicator is cleared on both the normal path and the error path.
            PleaseWaitVisible = False

        Catch ex As Exception
            WriteErrorLog(ex)
            PleaseWaitVisible = False
        End Try
    End Function

    ''' <summary>
    ''' Replaces ActiveGiftCardInfo with a GiftCard built from the cloud card in _activeCard,
    ''' including converted transactions.
    ''' </summary>
    Private Async Function CloudGiftCardInfoToLocalGiftCardInfo() As Task

        Try
            ActiveGiftCardInfo = New GiftCard
            With ActiveGiftCardInfo

                .GiftCardID = _activeCard.CardID
                ' The type is fixed at 3, so only the third Case runs, and its label comes from an
                ' awaited translation lookup.
                .GiftCardTypeID = 3
                Select Case .GiftCardTypeID
                    Case 1
                        .GiftCardTypeText = TT_GIFTCARD
                    Case 2
                        .GiftCardTypeText = TT_LOYALTYCARD
                    Case 3
                        .GiftCardTypeText = Await Dataservice.GetLocalTranslation("GIFT & LOYALTY CARD", 99)
                End Select
                .GiftCardStripe = _activeCard.TrackData
                .UserId = CurrentUser.UserId
                .Disable = _activeCard.Deactivated
                ' The cloud expiry is turned into text and converted back to a date. ExpiresText
                ' then formats that date again for display.
                .Expires = FormatDateTime(_activeCard.Expires.ToString, DateFormat.ShortDate)
                .ExpiresText = FormatDateTime(.Expires.Value, DateFormat.ShortDate).ToString
                .PinNumber = 0
                .VoidReason = String.Empty
                .SettleOrderId = 0

                .DisableButtonText = TT_DEACTIVATE

                .DisableButtonIconPath = "F1 M 50.672,20.5864L 55.4219,25.3364L 55.422,38.0031L 42.7553,38.0031L 38.0053,33.2531L 46.8578,33.2522C 44.6831,30.8224 41.5227,29.2932 38.0052,29.2932C 31.4459,29.2932 26.1285,34.6106 26.1285,41.1699C 26.1285,44.4495 27.4579,47.4187 29.6071,49.5679L 25.6881,53.4869C 22.5359,50.3347 20.5862,45.9799 20.5862,41.1698C 20.5862,31.5494 28.385,23.7507 38.0053,23.7507C 42.9966,23.7507 47.4975,25.8499 50.6734,29.2137L 50.672,20.5864 Z "
                ' The start amount and AddValueTotalText both come from the add-value total.
                ' Missing cloud totals become 0 for the numeric fields.
                .StartAmount = _activeCard.GiftCardAddValueTotal.GetValueOrDefault
                .RemainingAmount = _activeCard.GiftCardAvailableBalance.GetValueOrDefault

                .StartAmountText = FormatCurrency(_activeCard.GiftCardAddValueTotal)
                .SalesTotalText = FormatCurrency(_activeCard.GiftCardSalesTotal)
                .AddValueTotalText = FormatCurrency(_activeCard.GiftCardAddValueTotal)

                .CardStatusText = TT_ENABLED

                .RemainingAmountText = FormatCurrency(_activeCard.GiftCardAvailableBalance)

                Dim giftTransactionlist As New List(Of LormeTia.GiftCardTransaction)
                ' A missing or empty cloud transaction list leaves the card with an empty list,
                ' never Nothing.
                If _activeCard.GiftCardTransactions IsNot Nothing AndAlso _activeCard.GiftCardTransactions.Count > 0 Then
                    For Each tran In _activeCard.GiftCardTransactions
                        giftTransactionlist.Add(ConvertCloudTransactionToLocalTransaction(tran))
                    Next
                End If
                .GiftCardTransactions = giftTransactionlist
                giftTransactionlist = Nothing
            End With

            ' Raised after the With block so that bindings read the filled-in card, not the blank
            ' one assigned at the start.
            OnPropertyChanged("ActiveGiftCardInfo")

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Only awaits StatusGiftCard(False). The transaction id and reason are not used by the code
    ''' shown.
    ''' </summary>
    Public Async Function VoidCloudTransaction(transactionId As Integer, voidReason As String) As Task
        Try
            Dim _tran = New CloudClient.GiftCardTransaction

            Await StatusGiftCard(False)

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Copies a processor response into the bound result panel. On approval, it prints and saves
    ''' according to the current transaction code.
    ''' </summary>
    Private Async Function ShowGiftEPayResponse(response As GIFTePayResponse) As Task
        Try
            With response

                .CashDrawerId = 1

                ' Masks the account number. For example, "6012345678901234" becomes "XXXX1234",
                ' and a number shorter than four characters is shown whole.
                CardNumberText = "XXXX" & Right(.AcctNo, 4).ToString

                ' Balance inquiries get a fixed header. Other transactions show their command
                ' status in upper case.
                TransactionResultHeaderText = If(.TranCode.ToUpper = "BALANCE", "GIFT CARD STATUS", UCase(.CmdStatus))

                ResponseFooterVisible = False
                ResponseFooterText = ""

                ResponseFieldText1 = "STATUS"
                ResponseFieldText2 = "CARD NUMBER"
                ResponseFieldText3 = "TRAN CODE"
                ResponseFieldText4 = "ORDER NUMBER"
                ResponseFieldText5 = "REFERENCE"
                ResponseFieldText6 = "AMOUNT"
                ResponseFieldText7 = "BALANCE"

                ResponseFieldValue1 = UCase(.TextResponse)
                ResponseFieldValue2 = .AcctNo
                ResponseFieldValue3 = UCase(.TranCode) & " " & .AuthCode
                ResponseFieldValue4 = .InvoiceNo
                ResponseFieldValue5 = .RefNo

                ' The authorized amount wins over the purchase amount. If neither is numeric, the
                ' field is left blank.
                If IsNumeric(.AmountAuthorize) Then
                    ResponseFieldValue6 = FormatCurrency(.AmountAuthorize)
                ElseIf IsNumeric(.AmountPurchase) Then
                    ResponseFieldValue6 = FormatCurrency(.AmountPurchase)
                Else
                    ResponseFieldValue6 = ""
                End If

                If IsNumeric(.AmountBalance) Then
                    ResponseFieldValue7 = FormatCurrency(.AmountBalance)
                Else
                    ResponseFieldValue7 = ""
                End If

                ' The comparison ignores case. A missing CmdStatus or TranCode throws, and the
                ' panel is left partly filled.
                If .CmdStatus.ToUpper = "APPROVED" Then

                    ResponseButtonsVisible = True

                    ResponseIconData = ResponseIconCheckMark

                    ResultsBackgroundColor = "DarkGreen"
                    ResultsForegroundColor = "White"

                    Await PrintStatus()

                    ' The branch reads the field _GiftEPayTranCode, not the response, so that
                    ' field must describe this transaction. An approved ACTIVATE matches none of
                    ' the branches and saves nothing.
                    If _GiftEPayTranCode = eGIFTePayTranCode.VOID_RELOAD Then

                        Await SaveGiftEPayVoidReload(response)

                    ElseIf _GiftEPayTranCode = eGIFTePayTranCode.VOID_SALE Then

                        Await SaveGiftEPayVoidSale(response)

                    ElseIf _GiftEPayTranCode <> eGIFTePayTranCode.ACTIVATE And _
                           _GiftEPayTranCode <> eGIFTePayTranCode.VOID_SALE And _
                           _GiftEPayTranCode <> eGIFTePayTranCode.VOID_RELOAD Then

                        Await SaveGiftEPayResponse(response)

                    End If

                Else

                    ResponseButtonsVisible = False

                    ResponseIconData = ResponseIconError

                    ResultsBackgroundColor = "Red"
                    ResultsForegroundColor = "White"

                End If

                ' Cleared on both outcomes, before the panel's visibility is decided.
                PleaseWaitVisible = False

                ' Only an exact, upper-case "ABORTED" hides the panel. Setting response to Nothing
                ' clears only this local parameter.
                If .TextResponse = "ABORTED" Then
                    response = Nothing
                    ResponseVisible = False
                Else
                    ResponseVisible = True
                End If

            End With

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
