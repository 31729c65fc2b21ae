''' <summary>
''' Defines two named Integer values: NewOrder is 0 and ChangeTable is 1.
''' </summary>
Public Enum SeatingChartXamarinCallingFunction
    NewOrder
    ChangeTable
End Enum
