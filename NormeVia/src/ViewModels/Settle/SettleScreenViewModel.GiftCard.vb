' Tells the screen whether a card swipe may be taken: only for a gift card payment while the ID
' entry is showing. An error while checking is logged and gives False.
Imports LormeTia
Imports PosExtensionsStandard.Extensions
Imports Syncfusion.XForms.PopupLayout
Imports Xamarin.Essentials
Imports Xamarin.Forms

Namespace ViewModels.Settle
    Partial Public Class SettleScreenViewModel

#Region "Methods"

        Public Function GiftCardCanSwipe() As Boolean
            Try
                Return SelectedTransactionType.TransactionTypeId = Enums.PaymentMethods.GiftCard And EnterIDVisible = True
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GiftCardCanSwipe")
                Return False
            End Try
        End Function

#End Region

    End Class


End Namespace
