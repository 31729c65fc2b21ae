' Declares a private enumeration naming the full-screen views, from Start through DebugLog, whose
' members take the values 0 upward in the order listed.
Partial Public Class ManagerViewModel
    Inherits ViewModels.Base.BaseViewModel

#Region "Full screen Views"
    Private Enum eScreens
        Start
        CashDrawers
        Endofday
        Reports
        CashDrops
        EmployeeBanking
        Shutdown
        System
        Weather
        EventPricing
        WindowsStartup
        CashDrawerSettings
        MenuItemCounters
        PrepPrinters
        DebugLog
    End Enum
#End Region

End Class
