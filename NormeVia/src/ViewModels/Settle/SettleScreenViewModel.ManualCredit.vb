' Runs the manual credit entry panel. Resetting clears the auth code, gratuity and total, makes
' the auth code active and selects the presets whose text carries an asterisk. The active field is
' highlighted yellow. The check runs every rule rather than stopping early, so each failing check
' shows its error label.
Imports LormeTia
Imports PosExtensionsStandard.Extensions
Imports System

Namespace ViewModels.Settle
    Partial Public Class SettleScreenViewModel


#Region "Methods"

        Private Sub ManualCreditResetFields()
            Try
                CreditManualAuthCodeText = String.Empty
                CreditManualGratuityText = String.Empty
                CreditManualTotalText = String.Empty
                ManualCreditSetActiveElement(Enums.eSettleScreenManualCreditMode.AuthCode)
                ' Several presets can be selected at once when more than one text has an asterisk.
                If CreditManualPreset1Text.Contains("*") Then
                    CreditManualPreset1Selected = True
                Else
                    CreditManualPreset1Selected = False
                End If
                If CreditManualPreset2Text.Contains("*") Then
                    CreditManualPreset2Selected = True
                Else
                    CreditManualPreset2Selected = False
                End If
                If CreditManualPreset3Text.Contains("*") Then
                    CreditManualPreset3Selected = True
                Else
                    CreditManualPreset3Selected = False
                End If
                If CreditManualPreset4Text.Contains("*") Then
                    CreditManualPreset4Selected = True
                Else
                    CreditManualPreset4Selected = False
                End If
                ' With no asterisk in any preset text, the first preset is selected, so one is
                ' always chosen.
                If CreditManualPreset1Selected = False And CreditManualPreset2Selected = False And CreditManualPreset3Selected = False And CreditManualPreset4Selected = False Then
                    CreditManualPreset1Selected = True
                End If
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "ManualCreditResetFields")
            End Try
        End Sub

        Private Sub ManualCreditSetTextBackground()
            Try
                CreditManualAuthCodeBackground = If(_manualCreditMode = Enums.eSettleScreenManualCreditMode.AuthCode, "Yellow", "White")
                CreditManualGratuityBackground = If(_manualCreditMode = Enums.eSettleScreenManualCreditMode.Gratuity, "Yellow", "White")
                CreditManualTotalBackground = If(_manualCreditMode = Enums.eSettleScreenManualCreditMode.Total, "Yellow", "White")
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "ManualCreditSetTextBackground")
            End Try
        End Sub

        ''' <summary>
        ''' The checks run one after another without returning early, and each can only show its
        ''' error label. Clearing the labels is left to other code.
        ''' </summary>
        Private Function ManualCreditVerifyFields() As Boolean
            Try
                Dim result As Boolean = True
                ' OrElse stops at the first failing test, so the comparison with zero only sees
                ' numeric text.
                If CreditManualTotalText = String.Empty OrElse Not IsNumeric(CreditManualTotalText) OrElse CreditManualTotalText <= 0 Then
                    ManualCreditAmountErrorVisible = True
                    result = False
                End If
                If limitManualCreditTransactionAmount Then
                    ' A gratuity that isn't numeric counts as 0 toward the limit.
                    Dim gratuity As Double = If(IsNumeric(CreditManualGratuityText), CDbl(CreditManualGratuityText), 0)
                    ' Text that isn't numeric makes this conversion throw, and the catch returns
                    ' False.
                    Dim total As Double = CreditManualTotalText
                    Dim balanceDueWithGratuity As Double? = CurrentOrder.BalanceDue + gratuity
                    ' The total may include the gratuity: with 40 due and a gratuity of 5, a total
                    ' of 45 passes and 46 fails.
                    If total > balanceDueWithGratuity Then
                        ManualCreditAmountErrorVisible = True
                        result = False
                    End If
                End If
                If ManualCreditRequireAuthCode Then
                    ' Only emptiness is tested, so any non-empty code, even spaces, passes.
                    If CreditManualAuthCodeText.Length = 0 Then
                        ManualCreditAuthCodeErrorVisible = True
                        result = False
                    End If
                End If
                CreditManualEnterButtonEnabled = Not result
                Return result
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "ManualCreditVerifyFields")
                Return False
            End Try
        End Function

        Public Sub ManualCreditSetActiveElement(ByVal mode As Enums.eSettleScreenManualCreditMode)
            Try
                ' Stored before repainting because the repaint reads it.
                _manualCreditMode = mode
                ManualCreditSetTextBackground()
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "ManualCreditSetActiveElement")
            End Try
        End Sub

#End Region

    End Class


End Namespace
