' Manages the add/delete address prompt and records the chosen address and customer type on the
' selected customer. It also exposes the lists and commands the view binds to. Each settable
' property raises a change notification only when Object.Equals reports a different value. For
' List and ICommand instances this normally means a different object, so changing the contents of
' the same list instance raises nothing. The streets and cities lists are read straight from
' Dataservice and have no backing field.
Imports PosExtensions.CustomExtensions
Imports SettingsHelpers

Namespace ViewModels.CustomerInfo
Partial Public Class CustomerInfoViewModel
    ''' <summary>
    ''' Switches the prompt to add mode: it shows the add button, hides the delete button, and makes
    ''' the prompt area visible.
    ''' </summary>
    Private Sub ShowAddAddressPrompt()
        Try
            AddDeleteAddressPromptText = TT_CLICKADDTOADDANEWADDRESS
            DeleteAddressButtonVisible = False
            AddAddressButtonVisible = True
            AddDeleteAddressVisible = True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Delete is offered only when the customer has more than one address. With 2 addresses the
    ''' delete button shows; with 1 it is hidden and the prompt says at least one address is
    ''' required. SelectedCustomer.CustomerDetails must not be Nothing, otherwise the error is
    ''' logged and visibility is left unchanged.
    ''' </summary>
    Private Sub ShowDeleteAddressPrompt()
        Try
            If SelectedCustomer.CustomerDetails.Count > 1 Then
                DeleteAddressButtonVisible = True
                AddDeleteAddressPromptText = TT_CLICKDELETETODELETETHESELECTEDADDRESS
            Else
                DeleteAddressButtonVisible = False
                AddDeleteAddressPromptText = TT_ATLEASTONEADDRESSISREQUIRED
            End If

            AddAddressButtonVisible = False
            AddDeleteAddressVisible = True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    Private Sub CustomerDetailSelected(customerDetailsId As Integer)
        Try
            ' FirstOrDefault returns the first address with a matching ID, or Nothing if none
            ' matches. A Nothing result makes the keyboard handler's address cases fail and log on
            ' each key press.
            SelectedCustomerDetail = (From a In SelectedCustomer.CustomerDetails Where a.CustomerDetailsID = customerDetailsId).FirstOrDefault

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    Private Sub CustomerTypeSelected(customerTypeId As Integer)
        Try
            ' Stores the ID as given, without checking it against CustomerTypesList.
            SelectedCustomer.CustomerTypeId = customerTypeId

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#Region "  Lists and commands  "

    Public Property CustomerTypesList As List(Of LormeTia.CustomerType)
        Get
            Return _CustomerTypesList
        End Get
        Set(value As List(Of LormeTia.CustomerType))
            ' Object.Equals is True when both values are Nothing or when both are the same
            ' instance, so reassigning the current list does not refresh bindings.
            If Object.Equals(_CustomerTypesList, value) Then Return
            _CustomerTypesList = value
            OnPropertyChanged(NameOf(CustomerTypesList))
        End Set
    End Property

    Public Property OrderHistoryList As List(Of LormeTia.OrderWithDetails)
        Get
            Return _OrderHistoryList
        End Get
        Set(value As List(Of LormeTia.OrderWithDetails))
            If Object.Equals(_OrderHistoryList, value) Then Return
            _OrderHistoryList = value
            OnPropertyChanged(NameOf(OrderHistoryList))
        End Set
    End Property

    Public Property TaxExemptList As List(Of LormeTia.DescriptionBooleanValuePair)
        Get
            Return _TaxExemptList
        End Get
        Set(value As List(Of LormeTia.DescriptionBooleanValuePair))
            If Object.Equals(_TaxExemptList, value) Then Return
            _TaxExemptList = value
            OnPropertyChanged(NameOf(TaxExemptList))
        End Set
    End Property

    Public Property CallerIdList As List(Of LormeTia.CallerIDLogInfo)
        Get
            Return _CallerIdList
        End Get
        Set(value As List(Of LormeTia.CallerIDLogInfo))
            If Object.Equals(_CallerIdList, value) Then Return
            _CallerIdList = value
            OnPropertyChanged(NameOf(CallerIdList))
        End Set
    End Property

    Public Property CustomerSearchResults As List(Of LormeTia.CustomerSearchResult)
        Get
            Return _CustomerSearchResults
        End Get
        Set(value As List(Of LormeTia.CustomerSearchResult))
            If Object.Equals(_CustomerSearchResults, value) Then Return
            _CustomerSearchResults = value
            OnPropertyChanged(NameOf(CustomerSearchResults))
        End Set
    End Property

    ''' <summary>
    ''' This list is separate from SelectedCustomer.CustomerDetails, which the address prompt and
    ''' selection methods read.
    ''' </summary>
    Public Property CustomerDetails As List(Of LormeTia.CustomerDetail)
        Get
            Return _CustomerDetails
        End Get
        Set(value As List(Of LormeTia.CustomerDetail))
            If Object.Equals(_CustomerDetails, value) Then Return
            _CustomerDetails = value
            OnPropertyChanged(NameOf(CustomerDetails))
        End Set
    End Property

    Public Property DeliveryZonesList As List(Of LormeTia.DeliveryZone)
        Get
            Return _DeliveryZonesList
        End Get
        Set(value As List(Of LormeTia.DeliveryZone))
            If Object.Equals(_DeliveryZonesList, value) Then Return
            _DeliveryZonesList = value
            OnPropertyChanged(NameOf(DeliveryZonesList))
        End Set
    End Property

    ''' <summary>
    ''' Each read returns Dataservice's current list. This class raises no change event for it, so a
    ''' binding re-reads it only when the view asks again.
    ''' </summary>
    Public ReadOnly Property StreetsList As List(Of String)
        Get
            Return Dataservice.StreetsList
        End Get
    End Property

    Public ReadOnly Property CitiesList As List(Of String)
        Get
            Return Dataservice.CitiesList
        End Get
    End Property

    ''' <summary>
    ''' The command properties notify on assignment so that a command set after the view has bound
    ''' is still picked up by the bound controls.
    ''' </summary>
    Public Property MainButtonCommand As System.Windows.Input.ICommand
        Get
            Return _MainButtonCommand
        End Get
        Set(value As System.Windows.Input.ICommand)
            If Object.Equals(_MainButtonCommand, value) Then Return
            _MainButtonCommand = value
            OnPropertyChanged(NameOf(MainButtonCommand))
        End Set
    End Property

    Public Property SelectNextFieldCommand As System.Windows.Input.ICommand
        Get
            Return _SelectNextFieldCommand
        End Get
        Set(value As System.Windows.Input.ICommand)
            If Object.Equals(_SelectNextFieldCommand, value) Then Return
            _SelectNextFieldCommand = value
            OnPropertyChanged(NameOf(SelectNextFieldCommand))
        End Set
    End Property

    Public Property CallerIdSelectedCommand As System.Windows.Input.ICommand
        Get
            Return _CallerIdSelectedCommand
        End Get
        Set(value As System.Windows.Input.ICommand)
            If Object.Equals(_CallerIdSelectedCommand, value) Then Return
            _CallerIdSelectedCommand = value
            OnPropertyChanged(NameOf(CallerIdSelectedCommand))
        End Set
    End Property

    Public Property ReorderButtonCommand As System.Windows.Input.ICommand
        Get
            Return _ReorderButtonCommand
        End Get
        Set(value As System.Windows.Input.ICommand)
            If Object.Equals(_ReorderButtonCommand, value) Then Return
            _ReorderButtonCommand = value
            OnPropertyChanged(NameOf(ReorderButtonCommand))
        End Set
    End Property

    Public Property CustomerResultsButtonCommand As System.Windows.Input.ICommand
        Get
            Return _CustomerResultsButtonCommand
        End Get
        Set(value As System.Windows.Input.ICommand)
            If Object.Equals(_CustomerResultsButtonCommand, value) Then Return
            _CustomerResultsButtonCommand = value
            OnPropertyChanged(NameOf(CustomerResultsButtonCommand))
        End Set
    End Property

    Public Property CustomerResultsEditButtonCommand As System.Windows.Input.ICommand
        Get
            Return _CustomerResultsEditButtonCommand
        End Get
        Set(value As System.Windows.Input.ICommand)
            If Object.Equals(_CustomerResultsEditButtonCommand, value) Then Return
            _CustomerResultsEditButtonCommand = value
            OnPropertyChanged(NameOf(CustomerResultsEditButtonCommand))
        End Set
    End Property

    Public Property CustomerAccountPaymentNumberPadButtonCommand As System.Windows.Input.ICommand
        Get
            Return _CustomerAccountPaymentNumberPadButtonCommand
        End Get
        Set(value As System.Windows.Input.ICommand)
            If Object.Equals(_CustomerAccountPaymentNumberPadButtonCommand, value) Then Return
            _CustomerAccountPaymentNumberPadButtonCommand = value
            OnPropertyChanged(NameOf(CustomerAccountPaymentNumberPadButtonCommand))
        End Set
    End Property
#End Region

End Class
End Namespace
