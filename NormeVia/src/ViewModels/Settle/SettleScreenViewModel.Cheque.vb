' Drives the cheque entry panel, where one of three fields (number, gratuity, total) is active at
' a time. The active field has a yellow background and the rest are white. The total is checked
' before the cheque is accepted.
Imports LormeTia
Imports PosExtensionsStandard.Extensions
Imports Xamarin.Forms

Namespace ViewModels.Settle
    Partial Public Class SettleScreenViewModel

#Region "Methods"

        Private Sub ChequeSetTextBackground()
            Try
                ChequeNumberBackground = If(_ChequeMode = Enums.eSettleScreenChequeMode.ChequeNumber, "Yellow", "White")
                ChequeGratuityBackground = If(_ChequeMode = Enums.eSettleScreenChequeMode.ChequeGratuity, "Yellow", "White")
                ChequeTotalBackground = If(_ChequeMode = Enums.eSettleScreenChequeMode.ChequeTotal, "Yellow", "White")
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "ChequeSetTextBackground")
            End Try
        End Sub

        ''' <summary>
        ''' Fails when the total is not numeric, or is zero or below, and shows the amount error.
        ''' This method never hides that label, so clearing it is left to other code.
        ''' </summary>
        Private Function ChequeVerifyFields() As Boolean
            Try
                Dim result As Boolean = True
                If Not IsNumeric(ChequeTotalText) Then
                    ChequeAmountErrorVisible = True
                    result = False
                ElseIf ChequeTotalText <= 0 Then
                    ChequeAmountErrorVisible = True
                    result = False
                End If
                Return result
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "ChequeVerifyFields")
                Return True
            End Try
        End Function

        Public Sub ChequeSetActiveElement(ByVal mode As Enums.eSettleScreenChequeMode)
            Try
                ' The mode must be stored before repainting, since the repaint reads it.
                _ChequeMode = mode
                ChequeSetTextBackground()
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "ChequeSetActiveElement")
            End Try
        End Sub

#End Region

    End Class


End Namespace
