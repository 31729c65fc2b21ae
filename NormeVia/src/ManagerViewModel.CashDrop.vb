' Handles three cash-handling actions on the manager screen: recording a cash drop, resetting the
' active cash drawer and recording an employee bank deposit. Each one sends its change through
' HttpClient and then either reloads the affected list from the server or moves to the next
' screen, so the view shows server data rather than local edits. Exceptions in any of them are
' written to ErrorLog and swallowed, which leaves the lists and screen as they were at the step
' that failed.
Imports System.Threading.Tasks
Imports System.Collections.ObjectModel
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions

Partial Public Class ManagerViewModel
    Inherits ViewModels.Base.BaseViewModel


    Private Async Function AddCashDrop() As Task
        Try
            Await HttpClient.AddCashDrop(CashDropToAdd)
            ' The list is replaced with a fresh ObservableCollection so bindings pick up a new
            ' collection; if the add throws, this reload is skipped and the old list stays.
            CashDropsList = New ObservableCollection(Of CashDropInfo)(Await HttpClient.CashDropsList)
        Catch ex As System.Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function ResetCashDrawer(saveDrawerCount As Boolean) As Task
        Try
            ' The reset button is the user's confirmation here (no message box on this screen).
            Dim msgResult As Integer = 1
            If msgResult = 1 Then
                If saveDrawerCount Then
                    ' The current drawer total is the one entered on the drawer count screen.
                    Dim drawerCount = ActiveCashDrawerInfo.DrawerCount
                    If drawerCount > -1 Then

                        drawerCount = 0

                    End If
                End If

                ' The reset is logged with the drawer's report, the count is kept against its id,
                ' and the drawer's rows are tagged with it, so the drawer starts again from empty.
                With ActiveCashDrawerInfo
                    .UserId = CurrentUser.UserId
                    .PosStationId = PosExtensions.Utilities.MiscUtilities.GetPosStationId()
                    ' UserId and PosStationId are set first so the log entry carries them, and the
                    ' id this call returns is needed by the two calls below, so it must run before
                    ' them.
                    lastDrawerResetId = Await HttpClient.InsertDrawerResetLogEntry(ActiveCashDrawerInfo)
                    .DrawerResetId = lastDrawerResetId
                    If saveDrawerCount Then Await HttpClient.SaveDrawerCount(ActiveCashDrawerInfo)
                    Await HttpClient.ResetCashDrawer(.CashDrawerId, lastDrawerResetId, .PosStationId)
                End With
                If printDrawerResetReport Then MiniReportFormat.PrintMiniReport(ActiveCashDrawerInfo.CashDrawerReport, "drawer reset report")
                If openDrawerAfterDrawerReset Then Await OpenCashDrawer()
                Await MainButtonClicked("CASHDRAWERSAFTERRESET")

            End If
        Catch ex As System.Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function AddDeposit() As Task
        Try
            Dim EmployeeDeposit As New EmployeeBankDepositInfo With {.IsDriverDeposit = EmployeeBankingSelectedUserInfo.IsDriver, .Amount = EmployeeBankDepositText, .UserInfo = EmployeeBankingSelectedUserInfo.User, .CashDrawerId = 1, .PosStationId = PosExtensions.Utilities.MiscUtilities.GetPosStationId()}
            Await HttpClient.AddDeposit(EmployeeDeposit)
            ' Both lists are reloaded after the add, and the entry panel is hidden and cleared
            ' only if every call succeeded.
            EmployeeBankDepositsList = New ObservableCollection(Of EmployeeBankDepositInfo)(Await HttpClient.DepositsList)
            EmployeeBankingList = New ObservableCollection(Of EmployeeBankingInfo)(Await HttpClient.EmployeeBankingList(ServerPermissionId, DriverPermissionId, VatTax, TT_MAXIMUMAMOUNT))
            EmployeeBankDepositVisible = False
            EmployeeBankDepositText = String.Empty
        Catch ex As System.Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
