''' <summary>
''' Defines four named Integer values, numbered 0 through 3 in declared order, with NewOrder as 0.
''' </summary>
Public Enum SeatingChartCallingFunction
    NewOrder
    ChangeTable
    ManageTables
    TableSelectReservation
End Enum
