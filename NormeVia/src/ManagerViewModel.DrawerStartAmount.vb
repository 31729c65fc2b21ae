' Shows and toggles whether the drawer start amount prompt is enabled.
' GetDrawerStartAmountSettings reads the current setting and sets the header and button text to
' match, while EnableDisableDrawerStartAmountPrompt writes the opposite value to the registry
' without touching those texts, so they change only when GetDrawerStartAmountSettings runs again.
Imports SettingsHelpers
Imports PosExtensions
Partial Public Class ManagerViewModel
#Region "Private Methods"

    Private Sub GetDrawerStartAmountSettings()
        Try
            DrawerStartAmountPromptEnabled = Manager.DrawerReset.ManagerCashDrawers.DrawerStartAmountVisibility()

            If DrawerStartAmountPromptEnabled Then
                DrawerStartAmountHeaderText = "DRAWER START AMOUNT PROMPT ENABLED"
                DrawerStartAmountButtonText = "CLICK TO DISABLE DRAWER START AMOUNT PROMPT"
            Else
                DrawerStartAmountHeaderText = "DRAWER START AMOUNT PROMPT DISABLED"
                DrawerStartAmountButtonText = "CLICK TO ENABLE DRAWER START AMOUNT PROMPT"
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub EnableDisableDrawerStartAmountPrompt()
        Try
            ' Writes "0" under Peripherals\CashDrawers when the setting currently reads True and
            ' "1" otherwise, inverting it.
            If Manager.DrawerReset.ManagerCashDrawers.DrawerStartAmountVisibility = True Then
                RegistryHelpers.RegWrite("Peripherals\CashDrawers", "DrawerStartAmountVisibility", "0")
            Else
                RegistryHelpers.RegWrite("Peripherals\CashDrawers", "DrawerStartAmountVisibility", "1")
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#End Region 'Private Methods

End Class
