''' <summary>
''' What ShutdownMessage asks its receiver to do: close the application, restart the machine or
''' switch it off.
''' </summary>
Public Enum eShutDown
    CloseApp = 0
    RebootWindows = 1
    ShutdownWindows = 2
End Enum
