' Handles manual credit entry on the settle screen: LoadManualCreditPresets clears the entry
' fields and builds up to four preset buttons from settings, and ManualCreditNumberPadClicked
' routes each pad button id to processing, preset choice, a field switch or digit entry. Digits go
' into the auth code, gratuity or total field, whichever _manualCreditMode currently names, and
' the preset Selected flags record the chosen preset. ManualCreditTransactionProcess reads those
' fields and flags, saves the transaction, attaches the auth code, then reloads the order and
' notifies other listeners. Each method catches and logs its own exceptions, so a failure stops
' that method's remaining steps without reaching the caller.
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
    Inherits BaseViewModel

#Region "Credit Manual"

    Private Async Function LoadManualCreditPresets() As Task
        Try

            Me.ManualCreditAmountErrorVisible = False
            Me.ManualCreditAuthCodeErrorVisible = False

            Me._ManualCreditRequireAuthCode = Await Me.GetBooleanSetting("RequireManualCreditAuthCode")

            ' Entry starts on the auth code field, and the background refresh after it keeps the
            ' highlighted field in step with the mode.
            Me._manualCreditMode = eSettleScreenManualCreditMode.AuthCode
            Me.ManualCreditSetTextBackground()


            Me.CreditManualAuthCodeText = String.Empty
            Me.CreditManualGratuityText = String.Empty
            Me.CreditManualTotalText = String.Empty

            ' Preset labels come from the CreditCardButton1 to 4 settings. Trim returns an empty
            ' string for Nothing, so a missing, blank or whitespace-only setting hides its button
            ' below.
            Me.CreditManualPreset1Text = Trim(Await Me.GetStringSetting("CreditCardButton1"))
            Me.CreditManualPreset2Text = Trim(Await Me.GetStringSetting("CreditCardButton2"))
            Me.CreditManualPreset3Text = Trim(Await Me.GetStringSetting("CreditCardButton3"))
            Me.CreditManualPreset4Text = Trim(Await Me.GetStringSetting("CreditCardButton4"))

            If Me.CreditManualPreset1Text.Length = 0 Then
                Me.CreditManualPreset1Visible = False
            Else
                Me.CreditManualPreset1Visible = True
            End If

            If Me.CreditManualPreset2Text.Length = 0 Then
                Me.CreditManualPreset2Visible = False
            Else
                Me.CreditManualPreset2Visible = True
            End If

            If Me.CreditManualPreset3Text.Length = 0 Then
                Me.CreditManualPreset3Visible = False
            Else
                Me.CreditManualPreset3Visible = True
            End If

            If Me.CreditManualPreset4Text.Length = 0 Then
                Me.CreditManualPreset4Visible = False
            Else
                Me.CreditManualPreset4Visible = True
            End If

            ' Select * by default.

            If Me.CreditManualPreset1Text.Contains("*") Then
                Me.CreditManualPreset1Selected = True
            Else
                Me.CreditManualPreset1Selected = False
            End If

            ' Each label is checked on its own, so several starred labels all start selected, and
            ' ManualCreditTransactionProcess then uses the highest-numbered one. With no star,
            ' none is selected and the sort order falls back to 1.
            If Me.CreditManualPreset2Text.Contains("*") Then
                Me.CreditManualPreset2Selected = True
            Else
                Me.CreditManualPreset2Selected = False
            End If

            If Me.CreditManualPreset3Text.Contains("*") Then
                Me.CreditManualPreset3Selected = True
            Else
                Me.CreditManualPreset3Selected = False
            End If

            If Me.CreditManualPreset4Text.Contains("*") Then
                Me.CreditManualPreset4Selected = True
            Else
                Me.CreditManualPreset4Selected = False
            End If

        Catch ex As Exception

            ' The exception is logged and swallowed, so fields reset before the failure stay
            ' reset.
            ErrorLog.WriteErrorLog(ex, NameOf(Me.LoadManualCreditPresets))

        End Try

    End Function

    Private Async Function ManualCreditNumberPadClicked(buttonId As Integer) As Task
        Try

            ' Any press hides the error messages left from an earlier failed Process attempt.
            Me.ManualCreditAmountErrorVisible = False
            Me.ManualCreditAuthCodeErrorVisible = False

            ' Button ids: 100 is Process, 101 to 104 are presets, 99, 199 and 299 are the field
            ' keys, and anything else is taken as a digit.
            If buttonId = 100 Then ' Process pressed.
                If Me.ManualCreditVerifyFields() Then
                    Await Me.ManualCreditTransactionProcess()
                Else
                    Exit Try
                End If
            ElseIf buttonId >= 101 And buttonId <= 104 Then ' Preset buttons.
                ' Exactly one preset ends selected, like a radio group.
                Me.CreditManualPreset1Selected = (buttonId = 101)
                Me.CreditManualPreset2Selected = (buttonId = 102)
                Me.CreditManualPreset3Selected = (buttonId = 103)
                Me.CreditManualPreset4Selected = (buttonId = 104)
            ElseIf buttonId = 99 Or buttonId = 199 Or buttonId = 299 Then ' Backspace, Gratuity>, Total>.
                Select Case buttonId
                    Case 99
                        Me._manualCreditMode = eSettleScreenManualCreditMode.AuthCode
                        ' Backspace also switches back to auth code mode, so it only ever edits
                        ' the auth code; for example "123" becomes "12".
                        If Me.CreditManualAuthCodeText.Length > 0 Then Me.CreditManualAuthCodeText = Strings.Left(Me.CreditManualAuthCodeText, Me.CreditManualAuthCodeText.Length - 1)
                    Case 199
                        Me._manualCreditMode = eSettleScreenManualCreditMode.Gratuity
                        ' Choosing the gratuity or total field clears it, so the digits that
                        ' follow start a fresh amount.
                        Me.CreditManualGratuityText = String.Empty
                    Case 299
                        Me._manualCreditMode = eSettleScreenManualCreditMode.Total
                        Me.CreditManualTotalText = String.Empty
                End Select
                Me.ManualCreditSetTextBackground()
            Else ' Number padd buttons 0 to 9.
                ' Every remaining id is appended as text, so the id itself is the digit entered.
                Select Case Me._manualCreditMode
                    Case eSettleScreenManualCreditMode.AuthCode
                        Dim authCodeValue As Integer = 0
                        ' The candidate text must parse as an Integer: "214748364" plus 8 would be
                        ' 2147483648, above Integer.MaxValue, so that digit is dropped. Leading
                        ' zeros stay in the text.
                        If Integer.TryParse(Me.CreditManualAuthCodeText & buttonId.ToString, authCodeValue) Then
                            Me.CreditManualAuthCodeText = Me.CreditManualAuthCodeText & buttonId.ToString
                        End If
                    Case eSettleScreenManualCreditMode.Gratuity
                        Dim displayAmount As String = String.Empty
                        ' The gratuity and total fields stop taking digits at
                        ' _numberPadInputLimit. The auth code stops once it would not fit an Integer.
                        If Len(Me.CreditManualGratuityText) < Me._numberPadInputLimit Then ' limit length

                            displayAmount = Me.CreditManualGratuityText & buttonId.ToString

                            ' buttonId + 48 is the character code of the digit pressed, so 7
                            ' passes 55.
                            Me.CreditManualGratuityText = PosExtensions._settleScreenClasses.CurrencyField(displayAmount, buttonId + 48, False)
                        End If
                        Exit Select
                    Case eSettleScreenManualCreditMode.Total
                        Dim displayAmount As String = String.Empty
                        ' The length limit is checked on the current text, before the new digit is
                        ' added.
                        If Len(Me.CreditManualTotalText) < Me._numberPadInputLimit Then ' limit length

                            displayAmount = Me.CreditManualTotalText & buttonId.ToString

                            Me.CreditManualTotalText = PosExtensions._settleScreenClasses.CurrencyField(displayAmount, buttonId + 48, False)
                        End If
                        Exit Select
                End Select

            End If

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex, NameOf(Me.ManualCreditNumberPadClicked))

        End Try

    End Function

    Public Async Function ManualCreditTransactionProcess(Optional isConfirmed As Boolean = False) As Task

        Try


            Dim processingFees As Double = 0
            Dim processingAmount As Double = 0
            Dim grandTotal As Double = 0

            Dim sortOrder As Integer = 1

            Dim authCode As Integer = 0
            Dim gratuity As Double = 0

            ' The finish-up view is shown at once and hidden again only when the amount check
            ' below fails.
            Me.FinishUpVisible = True

            ' Later checks overwrite earlier ones, so the highest-numbered selected preset wins.
            If Me.CreditManualPreset1Selected Then sortOrder = 1
            If Me.CreditManualPreset2Selected Then sortOrder = 2
            If Me.CreditManualPreset3Selected Then sortOrder = 3
            If Me.CreditManualPreset4Selected Then sortOrder = 4

            ' An empty or non-numeric auth code becomes 0, and leading zeros are lost in the
            ' conversion.
            If IsNumeric(Me.CreditManualAuthCodeText) Then
                authCode = CInt(Me.CreditManualAuthCodeText)
            Else
                authCode = 0
            End If

            If IsNumeric(Me.CreditManualGratuityText) Then
                gratuity = CDbl(Me.CreditManualGratuityText)
            Else
                gratuity = 0
            End If

            ' The saved amount is the total less gratuity: a total of 50.00 with 8.00 gratuity
            ' saves 42.00, and gratuity is passed separately. The total is converted with no
            ' numeric check, so text that CDbl cannot convert throws and is logged below.
            grandTotal = CDbl(Me.CreditManualTotalText) - gratuity
            If grandTotal < 0 Then
                Me.FinishUpVisible = False
                Me.ManualCreditAmountErrorVisible = True
                Exit Try
            End If

            ' The charge line shows the full entered total, gratuity included.
            Me.AmountTenderedCompleteText = Me.TT_CHARGEAMOUNT & " " & FormatCurrency(CDbl(Me.CreditManualTotalText).ToString, , TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            Me.ChangeDueCompleteText = Me.TT_TRANSACTIONSAVED
            Me.ChangeDueBackground = Me.Dataservice.AppTheme.AppThemeDark

            'Process Credit
            processingFees = Await Me.GetNumericSetting("CreditCardProcessingFees")
            ' The fee setting is a percentage of the amount without gratuity: 3 on 42.00 gives
            ' 1.26.
            processingAmount = processingFees * 0.01 * grandTotal

            Dim saveTransactionResult As TransactionStatus = Await Me.HttpClient.SaveTransaction(Me.SelectedTransactionType.TransactionTypeId, grandTotal, grandTotal,
                                                                                                 sortOrder, gratuity, Me.CurrentOrder,
                                                                                                 Me.CurrentUser.CashDrawerAssignment, Me.AutoSettleFractionalBalance,
                                                                                                 Me.AutoSettleOrdersWithNoTransactions, 0, 0, processingAmount)

            ' The customer receipt is triggered only when the save reports the order settled.
            If saveTransactionResult.IsSettled Then
                MiscUtilities.ExternalTriggerCustomerReceipt(Me.CurrentOrder.OrderId.GetValueOrDefault)
            End If

            ' The auth code is stored against the id returned by the save, so this call must
            ' follow it. It is 0 when none was entered.
            Await Me.HttpClient.TransactionSaveExtAuthCode(authCode, saveTransactionResult.TransactionId)

            Await Me.ReceiptCashDrawerThirdParty()

            ' The order is reloaded so the screen reflects the new transaction; the nullable order
            ' fields are converted with CInt and CBool.
            Await Me.LoadOrder(Me.CurrentOrder.OrderId.GetValueOrDefault, CInt(Me.CurrentOrder.CashierUserId),
                               CInt(Me.CurrentOrder.CashDrawerId), CBool(Me.CurrentOrder.QuickServe), 0, False,
                               CBool(Me.CurrentOrder.StayOnOrderEntryScreen))

            ' Broadcasts a GetOrdersMessage so other recipients can refresh their order lists.
            WeakReferenceMessenger.Default.Send(New GetOrdersMessage())

            Me.PoleDisplayOutput(Me.SelectedTransactionType.TransactionType1, FormatCurrency(CDbl(Me.CreditManualTotalText), , TriState.UseDefault, TriState.UseDefault, TriState.UseDefault), False)

        Catch ex As Exception

            ' A failure here skips the remaining steps, but steps already completed, such as the
            ' save, are not undone.
            ErrorLog.WriteErrorLog(ex, NameOf(Me.ManualCreditTransactionProcess))

        End Try

    End Function

#End Region

End Class
End Namespace
