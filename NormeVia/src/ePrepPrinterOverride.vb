' Defines three named actions, valued 0, 1 and 2 in declared order.
Imports SharedMethods = LormeTia.SharedMethods
Public Enum ePrepPrinterOverride
    ApplyOverride
    DiscardChanges
    LoadOrderDefaults
End Enum
