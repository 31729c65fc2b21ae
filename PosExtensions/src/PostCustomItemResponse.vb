''' <summary>
''' Plain holders for a success flag and, for posted custom items, sold product, transaction and
''' notice strings.
''' </summary>
Public Class CloudbedsSuccessResponse
    Property success As Boolean

End Class

Public Class PostCustomItemResponse
    Property success As Boolean
    Property Data As PostCustomItemResponseData

End Class

Public Class PostCustomItemResponseData
    Property soldProductId As String
    Property transactionID As String
    Property notice As String
End Class
