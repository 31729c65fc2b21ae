''' <summary>
''' Defines four named Integer values, 0 through 3, so Tables is the default zero value.
''' </summary>
Public Enum SeatingChartScreenMode
    Tables
    Reservations
    WaitingList
    Editor
End Enum
