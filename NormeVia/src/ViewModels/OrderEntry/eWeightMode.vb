' Declares two Integer values under ViewModels.OrderEntry: _scaleWeight is 0 and _manualWeight is
' 1.
Namespace ViewModels.OrderEntry
Public Enum eWeightMode
    _scaleWeight
    _manualWeight
End Enum
End Namespace
