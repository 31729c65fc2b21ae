' Deletes the cash drop held in CashDropToDelete on the server, then reloads CashDropsList from
' the server; failures are logged, not rethrown.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports SettingsHelpers

Partial Public Class ManagerViewModel
    Inherits ViewModels.Base.BaseViewModel

    Private Async Function DeleteCashDrop() As Task
        Try
            Await HttpClient.DeleteCashDrop(CashDropToDelete.CashDropID)
            CashDropsList = New ObservableCollection(Of CashDropInfo)(Await HttpClient.CashDropsList())
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
