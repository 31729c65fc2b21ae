Imports System.Threading.Tasks

Partial Public Class ManagerViewModel


  Public Async Function InitialSetup() As Task(Of Boolean)
    ' ManagerId is taken from the logged-in employee and must be set first, because the tip and
    ' mini-report loads below use it.
    ManagerId = The_Main_ViewModel.EmployeeId
    ManagerTips = Await Dataservice.ManagerLogInfo(ManagerId)
    EndofDaySettings = Await Dataservice.GetEndOfDaySettings()
    ShiftReports = New List(Of LormeTia.ManagerMiniReportInfo)(Await Dataservice.LoadMiniReport(ManagerId, Al_Settings.CurrentShift))
    Dim res As Boolean = Await LoadLiabilityReportAsync()
    Dim specialEvents As IEnumerable(Of LormeTia.SpecialEvent) = Await Dataservice.LoadSpecialEvent
    GetEventPricing()
    GetCategoryDepartments()

  End Function


End Class
