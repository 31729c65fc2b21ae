' A card swipe is accepted only for a loyalty card payment while the ID entry is showing. Any
' error while checking is logged and gives False.
Imports LormeTia
Imports PosExtensionsStandard.Extensions

Namespace ViewModels.Settle
    Partial Public Class SettleScreenViewModel


#Region "Methods"
        Public Function LoyaltyCardCanSwipe() As Boolean
            Try
                Return SelectedTransactionType.TransactionTypeId = Enums.PaymentMethods.LoyaltyCard And EnterIDVisible = True
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "LoyaltyCardCanSwipe")
                Return False
            End Try
        End Function
#End Region


    End Class
End Namespace
