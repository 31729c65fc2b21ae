Namespace ViewModels.CustomerInfo
Partial Public Class CustomerInfoViewModel

    ''' <summary>
    ''' The titles that the customer fields offer for SelectedCustomerDetail.PeopleTitle. The store
    ''' keeps no list of titles (no table or setting holds one), so none is offered.
    ''' </summary>
    Public ReadOnly Property PeopleTitleList As New List(Of String)

End Class
End Namespace
