' Runs the number pad for entering a cash drawer's start amount: digit buttons build up the text,
' and Enter or Done check that it is numeric before saving it to the active drawer. Enter then
' returns to the cash drawers screen, while Done instead saves that the start amount prompt should
' no longer be shown.
Imports System.Threading.Tasks
Imports SettingsHelpers
Imports PosExtensions
Imports PosExtensions.Manager

Partial Public Class ManagerViewModel

#Region " Drawer Start Amount "


    Private Async Function DrawerStartAmountNumberPadButtonClicked(ByVal buttonId As Integer) As Task
        Try
            ' The error flag is cleared on every press, so it only shows for the most recent one.
            DrawerStartAmountErrorVisible = False
            Select Case buttonId
                Case 100 'Enter
                    If Not IsNumeric(DrawerStartAmountText) Then
                        DrawerStartAmountErrorVisible = True
                        Exit Function
                    End If
                    DrawerReset.ManagerCashDrawers.SaveDrawerStartAmount(ActiveCashDrawerInfo, DrawerStartAmountText)
                    DrawerStartAmountVisible = False
                    _activeScreen = eScreens.System
                    Await MainButtonClicked("CASHDRAWERS")
                Case 99 'Clear
                    DrawerStartAmountText = String.Empty
                Case 199 'Done
                    If Not IsNumeric(DrawerStartAmountText) Then
                        DrawerStartAmountErrorVisible = True
                        Exit Function
                    End If
                    DrawerReset.ManagerCashDrawers.SaveDrawerStartAmount(ActiveCashDrawerInfo, DrawerStartAmountText)
                    DrawerReset.ManagerCashDrawers.SaveDrawerStartAmountVisibility(False)
                    DrawerStartAmountVisible = False
                Case 299 'Hide
                    DrawerStartAmountVisible = False
                Case 0 To 9
                    Dim alphaText As String = String.Empty
                    If Len(DrawerStartAmountText) < _numberPadInputLimit Then
                        alphaText = _DrawerStartAmountText & buttonId.ToString
                        ' Digits are appended only while the text is shorter than
                        ' _numberPadInputLimit; buttonId + 48 is the character code of the digit,
                        ' so button 5 gives 53, the code of '5'.
                        DrawerStartAmountText = _settleScreenClasses.CurrencyField(alphaText, buttonId + 48, False)
                    Else
                        DrawerStartAmountErrorVisible = True
                    End If

            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

End Class
