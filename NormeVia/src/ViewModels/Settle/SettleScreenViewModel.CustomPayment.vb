' Tracks which of the custom payment panel's three fields (currency, text, total) is being edited
' and highlights it in yellow, with the others white. Its field check accepts every entry.
Imports LormeTia
Imports PosExtensionsStandard.Extensions
Imports Xamarin.Essentials
Imports Xamarin.Forms

Namespace ViewModels.Settle
    Partial Public Class SettleScreenViewModel

#Region "Methods"

        Private Function CustomPaymentVerifyFields() As Boolean
            Try
                ' No field is examined, so any values pass.
                Return True
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CustomPaymentVerifyFields")
                Return False
            End Try
        End Function

        Private Sub CustomPaymentSetTextBackground()
            Try
                CustomPaymentCurrencyFieldBackground = If(customPaymentMode = Enums.eSettleScreenCustomPaymentMode.Currency, "Yellow", "White")
                CustomPaymentTextFieldBackground = If(customPaymentMode = Enums.eSettleScreenCustomPaymentMode.Text, "Yellow", "White")
                CustomPaymentTotalFieldBackground = If(customPaymentMode = Enums.eSettleScreenCustomPaymentMode.Total, "Yellow", "White")
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CustomPaymentSetTextBackground")
            End Try
        End Sub

        Public Sub CustomPaymentSetActiveElement(ByVal mode As Enums.eSettleScreenCustomPaymentMode)
            Try
                ' Stored first because the repaint reads this mode. A mode matching none of the
                ' three leaves all fields white.
                customPaymentMode = mode
                CustomPaymentSetTextBackground()
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "CustomPaymentSetActiveElement")
            End Try
        End Sub


#End Region

    End Class


End Namespace
