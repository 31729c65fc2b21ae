' Resets the settle screen with StartOver and then loads the order through the seven-argument
' LoadOrder overload. When the order came from order entry as cash exact change, it runs the
' amount-tendered process right away. Exceptions are logged, not rethrown.
Imports LormeTia
Imports SettingsHelpers
Namespace ViewModels.Settle
Partial Public Class SettleScreenViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    Public Async Function LoadOrder(orderId As Integer, currentUserId As Integer, cashDrawerId As Integer, quickServe As Boolean, paymentMethod As Integer, autoSettle As Boolean, stayOnOrderEntryScreen As Boolean, isCashExactChangeFromOrderEntry As Boolean) As Task
        Try
            StartOver()

            Await LoadOrder(orderId, currentUserId, cashDrawerId, quickServe, paymentMethod, autoSettle, stayOnOrderEntryScreen)

            If isCashExactChangeFromOrderEntry Then
                Await AmountTenderedTransactionProcess(True, False)
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

        End Try
    End Function

End Class
End Namespace
