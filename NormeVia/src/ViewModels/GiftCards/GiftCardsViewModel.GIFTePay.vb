' Both handlers accept a GIFTePayResponse and await GetGiftCardServerLog, writing any exception to
' ErrorLog so the returned Task finishes without faulting.
Imports LormeTia
Imports CommunityToolkit.Mvvm.Input
Imports SettingsHelpers

Namespace ViewModels.GiftCards
    Partial Public Class GiftCardsViewModel
        Inherits NormeVia.ViewModels.Base.BaseViewModel

        Private Async Function SaveGiftEPayVoidReload(response As GIFTePayResponse) As Task
            Try
                Await GetGiftCardServerLog()
            Catch ex As Exception
                ' Failures are logged and swallowed, so callers awaiting this never see an
                ' exception.
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function
        Private Async Function SaveGiftEPayVoidSale(response As GIFTePayResponse) As Task
            Try
                ' Behaves exactly like the reload handler above.
                Await GetGiftCardServerLog()
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function
    End Class
End Namespace
