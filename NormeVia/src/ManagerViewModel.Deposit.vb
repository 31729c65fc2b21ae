' Drives the employee bank deposit number pad and deposit voiding against the server via
' HttpClient. Buttons 0–9 append a digit, 99 clears the text, and 100 validates the amount before
' calling AddDeposit, raising the error flag on any rejection. Voiding reloads both the deposit
' list and the employee banking list. Exceptions are logged to ErrorLog, not rethrown.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Partial Public Class ManagerViewModel
    Private Async Function EmployeeBankDepositNumberPadButtonClicked(ButtonId As Int32) As Task
        Try

            EmployeeBankDepositErrorVisible = False
            Select Case ButtonId
                Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9

                    Dim value As String = String.Empty
                    ' Once the text reaches _numberPadInputLimit characters, further digits are
                    ' silently ignored.
                    If Len(EmployeeBankDepositText) >= _numberPadInputLimit Then

                        Exit Function
                    Else
                        value = _EmployeeBankDepositText & ButtonId.ToString

                    End If

                    ' ButtonId + 48 is the character code of the pressed digit; for example, 7
                    ' gives 55, the code of "7".
                    EmployeeBankDepositText = PosExtensions._settleScreenClasses.CurrencyField(value, ButtonId + 48, False)

                Case 100
                    If Not IsNumeric(EmployeeBankDepositText) Then
                        EmployeeBankDepositErrorVisible = True
                        Exit Function
                    End If

                    If CType(EmployeeBankDepositText, Double) <= 0 Then
                        EmployeeBankDepositErrorVisible = True
                        Exit Function
                    End If
                    ' An amount equal to the selected user's liability is accepted; only a larger
                    ' amount is rejected.
                    If CType(EmployeeBankDepositText, Double) > EmployeeBankingSelectedUserInfo.LiabilityReport.Liability Then
                        EmployeeBankDepositErrorVisible = True
                        Exit Function
                    End If


                    Await AddDeposit()
                Case 99
                    EmployeeBankDepositText = String.Empty

            End Select

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    Private Async Function VoidDeposit() As Task
        Try

            Await HttpClient.VoidDeposit(EmployeeBankDepositToVoid)

            ' If the void call throws, these steps are skipped, so the confirmation stays visible
            ' and the lists are not refreshed.
            EmployeeBankDepositConfirmVisible = False


            EmployeeBankDepositsList = New ObservableCollection(Of EmployeeBankDepositInfo)(Await HttpClient.DepositsList())

            EmployeeBankingList = New ObservableCollection(Of EmployeeBankingInfo)(Await HttpClient.EmployeeBankingList(ServerPermissionId, DriverPermissionId, VatTax, TT_MAXIMUMAMOUNT))

            EmployeeBankingVisible = True

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class
