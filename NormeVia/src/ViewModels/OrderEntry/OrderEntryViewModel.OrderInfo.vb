Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel
        Inherits BaseViewModel

        ''' <summary>
        ''' Shows the function buttons of the order entry screen and of its all-buttons page (info,
        ''' misc, add note, gratuity, discount, hold all, loyalty, comp order); what each one may do
        ''' is still decided by the user's permissions that the views bind beside these flags.
        ''' </summary>
        Private Sub ShowFunctionButtons()
            Try
                InfoButtonVisible = True
                MiscButtonVisible = True
                AddNoteButtonVisible = True
                GratuityButtonVisible = True
                DiscountButtonVisible = True
                HoldAllButtonVisible = True
                LoyaltyButtonVisible = True
                CompOrderButtonVisible = True
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, NameOf(ShowFunctionButtons))
            End Try
        End Sub

        ''' <summary>
        ''' Opens the list of the staff that the order can be moved to (TransferServerCommand then
        ''' moves it).
        ''' </summary>
        Private Async Function TransferClicked() As Task
            Try
                HideAllPrompts()
                Await GetUsersTransfer()
                TransferVisible = True
                PushPage(XamarinPageType.TransferView)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex, NameOf(TransferClicked))
            End Try
        End Function

    End Class
End Namespace
