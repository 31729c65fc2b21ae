' Handles the amount-tendered entry on the settle screen. Preset buttons add a fixed value to
' whatever amount is already typed and write the sum back as text. A check decides whether the
' typed amount may be accepted. The text is formatted as local currency, except for
' foreign-currency tender, where it is a plain number. The check shows or hides the error label
' itself, so callers only need to act on its result.
Imports PosExtensionsStandard.Extensions
Imports System.Globalization
Imports Microsoft.VisualBasic

Namespace ViewModels.Settle
    Partial Public Class SettleScreenViewModel
        Inherits NormeVia.ViewModels.Base.BaseViewModel

#Region "Methods"

        ''' <summary>
        ''' Presses accumulate: with 5 already entered and a preset value of 10, the text becomes
        ''' 15, formatted. A presetId outside 1 to 6 adds nothing but still reformats the current
        ''' amount.
        ''' </summary>
        Private Sub AmountTenderedPreset(ByVal presetId As Integer)
            Try
                'if Amount Tendered is numeric then start from it, otherwise initiate it as zero
                Dim tempCash As Double = If(IsNumeric(AmountTenderedText), Double.Parse(_AmountTenderedText, NumberStyles.Currency), 0)
                'switch to each preset Id,and adds the presetValue
                Select Case presetId
                    Case 1
                        tempCash += _Preset1Value
                    Case 2
                        tempCash += _Preset2Value
                    Case 3
                        tempCash += _Preset3Value
                    Case 4
                        tempCash += _Preset4Value
                    Case 5
                        tempCash += _Preset5Value
                    Case 6
                        tempCash += _Preset6Value
                End Select
                'set Currency and leave text box with this Amount
                If SelectedTransactionType.TransactionTypeId <> LormeTia.Enums.PaymentMethods.ForeignCurrency Then
                    AmountTenderedText = FormatCurrency(tempCash)
                Else
                    AmountTenderedText = FormatNumber(tempCash)
                End If
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "AmountTenderedPreset")
            End Try
        End Sub

        Private Function AmountTenderedVerify() As Boolean
            Try
                Dim flag As Boolean = True
                ' Empty or whitespace-only text fails before any parse is tried.
                If Len(Trim(AmountTenderedText)) = 0 Then
                    flag = False
                ElseIf Double.Parse(_AmountTenderedText, NumberStyles.Currency) <= 0 Then
                    flag = False
                ElseIf CDbl(FormatNumber(Double.Parse(_AmountTenderedText, NumberStyles.Currency))) > CDbl(FormatNumber(GiftCardMaximumAmountTendered)) And SelectedTransactionType.TransactionTypeId = 4 Then
                    flag = False
                ElseIf CDbl(FormatNumber(Double.Parse(_AmountTenderedText, NumberStyles.Currency))) > CDbl(FormatNumber(LoyaltyCardMaximumAmountTendered)) And SelectedTransactionType.TransactionTypeId = 14 Then
                    flag = False
                End If
                ' Set both ways, so a passing check also hides an earlier error.
                AmountTenderedErrorVisible = Not flag
                Return flag
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "AmountTenderedVerify")
                ' An exception here is logged and treated as failing, and the error label is shown.
                AmountTenderedErrorVisible = True
                Return False
            End Try
        End Function

#End Region

    End Class


End Namespace
