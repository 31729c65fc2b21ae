
Imports System.Threading.Tasks
Imports System.Collections.ObjectModel
Imports LormeTia

Partial Public Class ManagerViewModel


  ''' <summary>
  ''' Loads the manager screen's lists: the mini reports (translated), the special events, the
  ''' employee banking list with its deposits, end-shift logs and cash drops, the event pricing,
  ''' the drawer start amount settings, the payment methods and the drawer count and assignment
  ''' settings. A failed load is logged and the
  ''' lists loaded before it stay.
  ''' </summary>
  Public Async Function InitialSetup() As Task(Of Boolean)
    Try
      ManagerReportsList = New ObservableCollection(Of ManagerMiniReportInfo)(Await HttpClient.ManagerReportsList())
      TranslateManagerReports()
      EndOfDaySpecialEvents = New ObservableCollection(Of SpecialEvent)(Await HttpClient.SpecialEvents())
      EmployeeBankingList = New ObservableCollection(Of EmployeeBankingInfo)(Await HttpClient.EmployeeBankingList(ServerPermissionId, DriverPermissionId, VatTax, TT_MAXIMUMAMOUNT))
      EmployeeBankDepositsList = New ObservableCollection(Of EmployeeBankDepositInfo)(Await HttpClient.DepositsList())
      EmployeeBankEndShiftLogList = New ObservableCollection(Of EndShiftLogInfo)(Await HttpClient.EndShiftLogsList())
      CashDropsList = New ObservableCollection(Of CashDropInfo)(Await HttpClient.CashDropsList())
      GetEventPricing()
      GetDrawerStartAmountSettings()
      GetPaymentMethods()
      ' The drawer screens branch on these two location settings.
      ShowDrawerCount = Await GetBooleanSetting("ShowDrawerCount")
      AssignCashDrawers = Await GetBooleanSetting("AssignCashDrawers")
      Return True
    Catch ex As Exception
      SettingsHelpers.ErrorLog.WriteErrorLog(ex)
      Return False
    End Try
  End Function

  ''' <summary>
  ''' The start sends this once the data service is set up; the lists are loaded again then.
  ''' </summary>
  Private Async Sub OnViewModelInitialSetupMessage(recipient As Object, message As ViewModelInitialSetupMessage)
    Await InitialSetup()
  End Sub


End Class
