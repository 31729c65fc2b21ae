' Prepares and runs the settle screen, where an order is paid. InitialSetup resets each entry
' field's background and error flag, reads the stored settings into fields, and loads currency,
' payment buttons and presets before StartOver runs last. After a payment,
' ReceiptCashDrawerThirdParty may open the drawer, print a receipt and record a table status
' event, then saves a receipt record. PrintStatus and PrintGiftCardCloud handle gift card output.
' Every routine catches its own exceptions and logs them without rethrowing, so callers never see
' a failure.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports HttpClientAPI
Imports NormeVia.ViewModels.Navigation
Imports System.Runtime.InteropServices
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers
Imports System.Linq
Imports System.Threading.Tasks
Imports LormeTia.Enums
Imports Xamarin.Essentials
Namespace ViewModels

Namespace Settle
Partial Public Class SettleScreenViewModel
    Inherits BaseViewModel

#Region "SetUp"


    Public Async Function InitialSetup() As Task(Of Boolean)
        Try
            ' Only the change-due area follows the app theme. The other entry areas get fixed
            ' colour names.
            ChangeDueBackground = Dataservice.AppTheme.AppThemeDark.ToString
            PaymentDetailsBackground = "Red"
            CreditManualAuthCodeBackground = "Yellow"
            CreditManualTotalBackground = "Yellow"
            CreditManualGratuityBackground = "Yellow"
            ChequeNumberBackground = "Yellow"
            ChequeTotalBackground = "Yellow"
            ChequeGratuityBackground = "Yellow"
            CustomerAccountTransactionAmountBackground = "Yellow"
            CustomerAccountTransactionGratuityBackground = "Yellow"
            CurrentOrder.SummaryHeaderBackground = "Yellow"
            ' Settings are awaited one at a time and cached in fields, so later handlers read the
            ' field instead of querying again.
            _disableArchivedOrderRecall = Await GetBooleanSetting("DisableArchivedOrderRecall")
            _giftCardsNeverExpire = Await GetBooleanSetting("GiftCardsNeverExpire")
            _numberPadInputLimit = CType(Await GetNumericSetting("NumberPadInputLimit"), Integer)
            wedgeScannerTerminator = Await GetStringSetting("WedgeScannerTerminator")
            limitManualCreditTransactionAmount = Await GetBooleanSetting("LimitManualCreditTransactionAmount")
            AmountTenderedErrorVisible = False
            IDEnteredErrorVisible = False
            ' The order-type icon and the selected payment method icon both start with the same
            ' string.
            CurrentOrder.OrderTypeIcon = "F1 M 133.333,48.0586L 133.333,35.362L 124.948,35.362L 66.6667,-1.52588e-005L 8.38278,35.3606L 0,35.3606L 0,48.0573L 3.81052,48.0573L 3.81052,102.659L 0,102.659L 0,115.357L 133.333,115.357L 133.333,102.659L 129.523,102.659L 129.523,48.0586L 133.333,48.0586 Z M 66.6667,14.8502L 100.471,35.362L 32.8613,35.362L 66.6667,14.8502 Z M 41.2708,102.66L 16.5078,102.66L 16.5078,48.0586L 41.2708,48.0586L 41.2708,102.66 Z M 79.3645,102.66L 53.9695,102.66L 53.9695,48.0586L 79.3645,48.0586L 79.3645,102.66 Z M 116.825,102.66L 92.0625,102.66L 92.0625,48.0586L 116.825,48.0586L 116.825,102.66 Z "
            SelectedPaymentMethodIcon = "F1 M 133.333,48.0586L 133.333,35.362L 124.948,35.362L 66.6667,-1.52588e-005L 8.38278,35.3606L 0,35.3606L 0,48.0573L 3.81052,48.0573L 3.81052,102.659L 0,102.659L 0,115.357L 133.333,115.357L 133.333,102.659L 129.523,102.659L 129.523,48.0586L 133.333,48.0586 Z M 66.6667,14.8502L 100.471,35.362L 32.8613,35.362L 66.6667,14.8502 Z M 41.2708,102.66L 16.5078,102.66L 16.5078,48.0586L 41.2708,48.0586L 41.2708,102.66 Z M 79.3645,102.66L 53.9695,102.66L 53.9695,48.0586L 79.3645,48.0586L 79.3645,102.66 Z M 116.825,102.66L 92.0625,102.66L 92.0625,48.0586L 116.825,48.0586L 116.825,102.66 Z "
            ' A fresh collection clears any transactions listed from an earlier session.
            TransactionsList = New ObservableCollection(Of Transaction)

            _giftCardPaymentPresetAmount = Await GetBooleanSetting("GiftCardPaymentPresetAmount")

            ' Payment buttons, presets and manual credit presets load before StartOver. StartOver
            ' is the final step of setup.
            LoadForeignCurrency()
            LoadPaymentButtonsAll()
            Await LoadPresets()
            Await LoadManualCreditPresets()
            StartOver()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try


    End Function

    Private Async Function PrintStatus() As Task
        Try
            ' The gift card method picks the path. WelsanexCentral prints through PrintGiftCard,
            ' and any other method reads the processor's response fields.
            Select Case PosExtensions._giftCards.GiftCardMethod
                Case PosExtensions.eGiftCardMethod.WelsanexCentral
                    ' Leading and trailing spaces are trimmed before the ID is passed to
                    ' PrintGiftCard.
                    Dim id As String = Microsoft.VisualBasic.Strings.Trim(IDEnteredText)

                    Await PrintGiftCard(id)
                Case Else
                    ' IsNumeric guards the CDbl conversion, so a non-numeric response field is
                    ' ignored instead of throwing.
                    If IsNumeric(ResponseFieldValue6) Then 'GiftCard balance
                        Dim temp As Double = CDbl(ResponseFieldValue6)
                    End If
                    If IsNumeric(ResponseFieldValue7) Then 'GiftCard activation status
                        Dim temp As Double = CDbl(ResponseFieldValue7)
                    End If
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function ReceiptCashDrawerThirdParty() As Task
        Try
            ' The drawer opens only when the first payment method with the cash transaction type
            ' has OpenDrawer set.
            If (From pm In Me._paymentMethodsAll Where pm.TransactionTypeId = PosExtensions.eTransactionType.Cash).FirstOrDefault().OpenDrawer Then
                Await OpenCashDrawer()
            End If

            If PosExtensions._settleScreenClasses.PayNowReceipt Then
                Await PrintCustomerReceipt(CurrentOrder.OrderId.GetValueOrDefault(), False, False, False, False, False, "", False)
            End If

            ' SeatingChartId is nullable. If it is Nothing, the comparison gives Nothing and the
            ' block is skipped, the same as a value of 0.
            If CurrentOrder.SeatingChartId > 0 AndAlso Dataservice.TableStatusEnabled Then
                Dim statusId As Integer = CInt(Await GetNumericSetting("TableStatusAfterPayment"))
                ' Each call builds a new event with its own RowGuid, the current time, and
                ' IsSynced set to False.
                Dim tableStatus As New TableStatusEvent() With {
                    .Archived = False,
                    .IsSynced = False,
                    .RowGuid = Guid.NewGuid(),
                    .SeatingChartId = CurrentOrder.SeatingChartId.GetValueOrDefault(),
                    .TableStatusId = statusId,
                    .TicketId = CurrentOrder.TicketId,
                    .TimeDateStamp = Now,
                    .UserId = CurrentUser.UserId
                }

                Await HttpClient.SaveTableStatusEvent(tableStatus)
            End If
            ' This runs whether or not a table status was saved. If an earlier step throws, it is
            ' skipped.
            Await Dataservice.SaveSevenShiftsReceipt(CurrentOrder.TicketId, VatTax)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function PrintGiftCardCloud() As Task
        Try
            ' IDEnteredText is overwritten with the card's track data before verification is
            ' called.
            IDEnteredText = _cloudServiceCardInfo.TrackData
            Await VerifyGiftCardCloudService(False, True)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region


End Class
End Namespace
End Namespace
