' Routes each gift card operation (status, reload, return, cash out, deactivate) to the processor
' chosen by _giftCards.GiftCardMethod. The ePay path goes through ProcessGiftEPay with a matching
' transaction code, the cloud path through ProcessCloudService, and the local server path through
' HttpClient. Every routine catches and logs its own exceptions, so callers awaiting them never
' see a failure and must judge the outcome from the view-model state.
Imports System.Net.Http
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.JSonClasses
Imports NormeVia.ViewModels.HttpServices
Imports CloudClient
Imports CloudClient.DatabaseRoutines
Imports MobileEntities
Imports MobileEntities.Entities
Imports Newtonsoft.Json
Imports PosExtensions
Imports SettingsHelpers
Imports HttpClientAPI
Imports Xamarin.Forms
Imports System.Drawing.Printing
Imports Xamarin.Essentials

Namespace ViewModels.GiftCards
Partial Public Class GiftCardsViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel


#Region "Processing"

    ''' <summary>
    ''' isSwiped only reaches the ePay path; the cloud and local branches ignore it.
    ''' </summary>
    Private Async Function StatusGiftCard(isSwiped As Boolean) As Task
        Try
            Select Case _giftCards.GiftCardMethod
                Case eGiftCardMethod.ePay
                    Await ProcessGiftEPay(isSwiped, eGIFTePayTranCode.GiftStatus, Nothing)
                Case eGiftCardMethod.Local
                    ' For local cards no request is made here; showing the status panel is all
                    ' this branch does.
                    GiftCardStatusVisible = True
                Case eGiftCardMethod.ClientSide
                    Await ProcessCloudService(CloudServiceTransactionType.VerifyCard)
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function ReloadGiftCard(isSwiped As Boolean) As Task
        Try
            Select Case _giftCards.GiftCardMethod
                Case eGiftCardMethod.ClientSide
                    Await ProcessCloudService(CloudServiceTransactionType.GiftTransaction)
                Case eGiftCardMethod.Local
                    ' The value is added first so its order id can be kept. The card info is then
                    ' re-read, and the id is attached only after that read, because the fetched
                    ' object replaces ActiveGiftCardInfo and would drop an earlier assignment.
                    OrderIdToPrint = Await HttpClient.GiftCardAddValueAndReturnOrderId(CardNumberText, CurrentUser.UserId, AmountText)
                    ' If this read or the add-value call throws, the catch logs it and the settle
                    ' and status flags are not set, though OrderIdToPrint may already hold the new
                    ' order id.
                    ActiveGiftCardInfo = Await HttpClient.GetGiftCardInfoByCardTrack(CardNumberText, _giftCardsNeverExpire)
                    ActiveGiftCardInfo.SettleOrderId = OrderIdToPrint
                    SettleButtonVisible = True
                    GiftCardStatusVisible = True
                Case eGiftCardMethod.ePay
                    Await ProcessGiftEPay(isSwiped, eGIFTePayTranCode.GiftReload, Nothing)
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function ReturnGiftCard(isSwiped As Boolean) As Task
        Try
            Select Case _giftCards.GiftCardMethod()
                Case eGiftCardMethod.ClientSide
                Case eGiftCardMethod.ePay
                    Await ProcessGiftEPay(isSwiped, eGIFTePayTranCode.GiftReturn, Nothing)
                Case eGiftCardMethod.Local
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function CashOutGiftCard(isSwiped As Boolean) As Task
        Try
            Select Case _giftCards.GiftCardMethod()
                Case eGiftCardMethod.ClientSide
                Case eGiftCardMethod.ePay
                    Await ProcessGiftEPay(isSwiped, eGIFTePayTranCode.GiftCashOut, Nothing)
                Case eGiftCardMethod.Local
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Private Async Function DeactivateGiftCard(isSwiped As Boolean) As Task
        Try
            Select Case _giftCards.GiftCardMethod()
                Case eGiftCardMethod.ClientSide
                    ' Deactivation uses its own cloud transaction type, while reload uses the
                    ' general GiftTransaction type.
                    Await ProcessCloudService(CloudServiceTransactionType.DeactivateCard)
                Case eGiftCardMethod.ePay
                    Await ProcessGiftEPay(isSwiped, eGIFTePayTranCode.GiftDeactivate, Nothing)
                Case eGiftCardMethod.Local
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

#End Region


End Class
End Namespace
