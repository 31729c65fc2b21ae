Namespace ViewModels.CoreEnums
    ''' <summary>
    ''' How an order is served. The customer account payment passes TakeOut where the other
    ''' settle callers pass cash drawer 1.
    ''' </summary>
    Public Enum DineOption
        TakeOut = 1
    End Enum
End Namespace
