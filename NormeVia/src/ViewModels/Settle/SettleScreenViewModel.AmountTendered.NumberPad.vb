' Handles taps on the settle screen's amount-tendered number pad by routing each button id to
' preset, exact, whole-amount, enter, clear or digit handling. Shortcut buttons fill
' AmountTenderedText and then submit through AmountTenderedTransactionProcess. Enter first checks
' AmountTenderedVerify and then dispatches by the selected transaction type. Any exception is
' logged and not rethrown, so the awaiting caller never sees a failure.
Imports WelsanexPos.Business.Entities
Imports CommunityToolkit.Mvvm.Input
Imports PosExtensions.FoodService
Imports PosExtensions
Imports PosExtensions.BusinessClient
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports System

Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
    Inherits Base.BaseViewModel

    ''' <summary>
    ''' On number pad button click
    ''' </summary>
    Private Async Function AmountTenderedNumberPadButtonClicked(buttonId As Integer) As Task
        Try
            ' Clears any earlier error before the new tap is handled.
            AmountTenderedErrorVisible = False

            ' Check which button was tapped
            Select Case buttonId
                Case 101, 102, 103, 104, 105, 106 ' Preset buttons
                    ' Ids 101 to 106 map to presets 1 to 6. The payment is submitted only when the
                    ' parsed preset covers the balance: a balance of 12.50 with "$20.00" submits,
                    ' but a balance of 25 does not.
                    AmountTenderedPreset(buttonId - 100)
                    If CurrentOrder.BalanceDue <= Double.Parse(_AmountTenderedText, Globalization.NumberStyles.Currency) Then
                        Await AmountTenderedTransactionProcess(False, False)
                    End If
                Case 107 ' Exact amount
                    If SelectedTransactionType.TransactionTypeId = eTransactionType.Gratuity Then
                        ' Gratuity text uses FormatNumber, which gives two decimals and no
                        ' currency symbol.
                        AmountTenderedText = FormatNumber(CurrentOrder.BalanceDue, 2)
                    ElseIf SelectedTransactionType.TransactionTypeId = eTransactionType.Cash Then
                        ' Get cash discount amount
                        Dim discount = Await CalculateCashDiscount(CurrentOrder.BalanceDue)
                        ' The cash discount is subtracted, so a balance of 20.00 with a 0.60
                        ' discount fills 19.40 before submitting.
                        Dim amount = CurrentOrder.BalanceDue - discount
                        AmountTenderedText = FormatCurrency(amount)
                    Else
                        AmountTenderedText = FormatCurrency(CurrentOrder.BalanceDue)
                    End If
                    Await AmountTenderedTransactionProcess(False, False)

                Case 108 ' Whole amount
                    If SelectedTransactionType.TransactionTypeId <> eTransactionType.Gratuity Then
                        ' Int drops the fraction and one is added, so 17.25 becomes 18, and an
                        ' even 17.00 also becomes 18.
                        AmountTenderedText = FormatCurrency(Int(CurrentOrder.BalanceDue) + 1)
                    Else
                        AmountTenderedText = FormatNumber(Int(CurrentOrder.BalanceDue) + 1, 2)
                    End If

                    Await AmountTenderedTransactionProcess(False, False)

                Case 100 ' Enter
                    If AmountTenderedVerify() Then
                        ' Cash and foreign currency both go through the plain tendered-amount
                        ' process.
                        If SelectedTransactionType.TransactionTypeId = eTransactionType.Cash OrElse SelectedTransactionType.TransactionTypeId = LormeTia.Enums.PaymentMethods.ForeignCurrency Then
                            Await AmountTenderedTransactionProcess(False, False)
                        ElseIf SelectedTransactionType.TransactionTypeId = eTransactionType.GiftCard Then
                            Await GiftCardTransactionProcess()
                        ElseIf SelectedTransactionType.TransactionTypeId = eTransactionType.GiftCertificate Then
                            Await GiftCertificateTransactionProcess()
                        ElseIf SelectedTransactionType.TransactionTypeId = eTransactionType.Gratuity Then
                            Await AmountTenderedTransactionProcess(False, False)
                        ElseIf SelectedTransactionType.TransactionTypeId = eTransactionType.LoyaltyCard Then
                            Await LoyaltyCardTransactionProcess()
                        End If
                        ' The pad is hidden after any verified Enter, even when the type matches
                        ' none of the branches.
                        AmountTenderedVisible = False
                    End If

                Case 99 ' Clear
                    AmountTenderedText = String.Empty
                    ' The change notification is raised explicitly after clearing.
                    OnPropertyChanged(NameOf(AmountTenderedText))
                Case Else
                    ' Normal number buttons
                    ' Limit input
                    If Len(_AmountTenderedText) < _numberPadInputLimit Then
                        ' Digits are appended only while the text is under the input limit. Adding
                        ' 48 gives the character code of the digit, since '0' is 48.
                        Dim temp As String = AmountTenderedText + buttonId.ToString
                        AmountTenderedText = _settleScreenClasses.CurrencyField(temp, buttonId + 48, SelectedTransactionType.TransactionTypeId = eTransactionType.Gratuity)
                    End If

                    OnPropertyChanged(NameOf(AmountTenderedText))
            End Select
        Catch ex As Exception
            ' The error is written to the log and otherwise swallowed.
            ex.WriteErrorLog
        End Try
    End Function

End Class
End Namespace
