' Holds part of the deliveries view model: bindable properties for device registration, GPS
' location history, check-in commands and the open/closed button, plus the constructor and helpers
' for open-delivery selection and bulk check-in. Each property setter compares the new value with
' its backing field and raises a change notification, keyed by a name from
' DeliveriesChangedConsts, only when the value differs. The constructor creates the collections
' and wires every command to an awaited handler. It then runs InitialSetup and registers for
' ViewModelInitialSetupMessage so setup can run again later. Exceptions in these members are
' written to the error log instead of being rethrown.
Imports LormeTia
Imports LormeTia.Enums

Imports DalneTra
Imports NormeVia.Extensions.Theme
Imports NormeVia.GlobalVars
Imports NormeVia.Extensions.CollectionExtensions
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.Interfaces
Imports PosExtensions
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.Input
Imports MobileEntities.Models
Imports MobileEntities.EnumsPlusHelpers
Imports MobileEntities.Enums

Imports SettingsHelpers.ErrorLog
Imports System.Threading.Tasks
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices
Imports MoreLinq
Imports System.Collections.ObjectModel
Imports System.Windows.Input


Partial Public Class DeliveriesViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' The setter uses Object.Equals, so assigning the same command instance again raises no
    ''' notification and bindings are not refreshed. The constructor assigns a relay command that
    ''' converts its parameter with CInt and awaits CheckInButtonSettleCash.
    ''' </summary>
    Public Property CheckInSettleCashCommand As ICommand
        Get
            Return _CheckInSettleCashCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_CheckInSettleCashCommand, value) Then
                Return
            End If
            _CheckInSettleCashCommand = value
            OnPropertyChanged(DeliveriesChangedConsts.CheckInSettleCashCommand)
        End Set
    End Property


    ''' <summary>
    ''' The constructor assigns a relay command that converts its parameter with CInt and awaits
    ''' CheckInButtonCheckInOnly.
    ''' </summary>
    Public Property CheckInCheckInCommand As ICommand
        Get
            Return _CheckInCheckInCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_CheckInCheckInCommand, value) Then
                Return
            End If
            _CheckInCheckInCommand = value
            OnPropertyChanged(DeliveriesChangedConsts.CheckInCheckInCommand)
        End Set
    End Property

    ''' <summary>
    ''' Currently selected order for pizza/driver modal.
    ''' </summary>
    Public Property SelectedDeliveryOrderId As Integer
        Get
            Return _SelectedDeliveryOrderId
        End Get
        Set(ByVal value As Integer)
            ' Integer fields start at 0, so setting 0 before any other value raises no
            ' notification.
            If _SelectedDeliveryOrderId = value Then
                Return
            End If
            _SelectedDeliveryOrderId = value
            OnPropertyChanged(DeliveriesChangedConsts.SelectedDeliveryOrderId)
        End Set
    End Property

    Public Property OpenClosedButtonText As String
        Get
            Return _OpenClosedButtonText
        End Get
        Set(ByVal value As String)
            ' The comparison is ordinal, so "in" to "IN" counts as a change. Nothing compared with
            ' Nothing is equal, but Nothing compared with an empty string is not, so that change
            ' raises a notification.
            If String.Equals(_OpenClosedButtonText, value, StringComparison.Ordinal) Then Return
            _OpenClosedButtonText = value
            OnPropertyChanged(DeliveriesChangedConsts.OpenClosedButtonText)
        End Set
    End Property

    Public Property OpenClosedButtonIcon As String
        Get
            Return _OpenClosedButtonIcon
        End Get
        Set(ByVal value As String)
            ' In this code the text and the icon are set together, only from
            ' UpdateOpenClosedButtonText.
            If String.Equals(_OpenClosedButtonIcon, value, StringComparison.Ordinal) Then Return
            _OpenClosedButtonIcon = value
            OnPropertyChanged(DeliveriesChangedConsts.OpenClosedButtonIcon)
        End Set
    End Property
    ''' <summary>
    ''' Currently selected driver in GPS Detail map.
    ''' </summary>
    Public Property SelectedDriverGuid As String
        Get
            Return _SelectedDriverGuid
        End Get
        Set(ByVal value As String)
            ' The same ordinal comparison applies, so a GUID string that differs only in letter
            ' case is treated as a new driver selection.
            If String.Equals(_SelectedDriverGuid, value, StringComparison.Ordinal) Then Return
            _SelectedDriverGuid = value
            OnPropertyChanged(DeliveriesChangedConsts.SelectedDriverGuid)
        End Set
    End Property

    ''' <summary>
    ''' Locations for selected existing driver delivery app device
    ''' </summary>
    Public Property LocationHistory As ObservableCollection(Of GpsPost)
        Get
            Return _LocationHistory
        End Get
        Set(ByVal value As ObservableCollection(Of GpsPost))
            ' Only the collection reference is compared. Adding or removing items in the current
            ' collection raises no notification here; ObservableCollection reports those changes
            ' through its own CollectionChanged event.
            If Equals(_LocationHistory, value) Then
                Return
            End If
            _LocationHistory = value
            OnPropertyChanged(DeliveriesChangedConsts.LocationHistory)
        End Set
    End Property

    ''' <summary>
    ''' Time remaining for currently selected item
    ''' </summary>
    Public Property DeviceRegistrationTimeRemaining As String
        Get
            Return _DeviceRegistrationTimeRemaining
        End Get
        Set(ByVal value As String)
            ' This holds display text, so a new notification is raised only when the formatted
            ' text itself changes.
            If String.Equals(_DeviceRegistrationTimeRemaining, value, StringComparison.Ordinal) Then Return
            _DeviceRegistrationTimeRemaining = value
            OnPropertyChanged(DeliveriesChangedConsts.DeviceRegistrationTimeRemaining)
        End Set
    End Property

    Public Property GetAllDevicesPleaseWaitVisible As Boolean
        Get
            Return _GetAllDevicesPleaseWaitVisible
        End Get
        Set(ByVal value As Boolean)
            If _GetAllDevicesPleaseWaitVisible = value Then Return
            _GetAllDevicesPleaseWaitVisible = value
            OnPropertyChanged(DeliveriesChangedConsts.GetAllDevicesPleaseWaitVisible)
        End Set
    End Property
    Public Property DeactivateDriverDeviceButtonEnabled As Boolean
        Get
            Return _DeactivateDriverDeviceButtonEnabled
        End Get
        Set(ByVal value As Boolean)
            If _DeactivateDriverDeviceButtonEnabled = value Then Return
            _DeactivateDriverDeviceButtonEnabled = value
            OnPropertyChanged(DeliveriesChangedConsts.DeactivateDriverDeviceButtonEnabled)
        End Set
    End Property

    ''' <summary>
    ''' This is a stored value. It is separate from GetSelectedDeviceCode, which computes a code
    ''' from DeliveryAppRegistrations on demand.
    ''' </summary>
    Public Property SelectedDeviceCode As Integer
        Get
            Return _SelectedDeviceCode
        End Get
        Set(ByVal value As Integer)
            If _SelectedDeviceCode = value Then Return
            _SelectedDeviceCode = value
            OnPropertyChanged(DeliveriesChangedConsts.SelectedDeviceCode)
        End Set
    End Property


    Public Property DeviceSelectedCommand As ICommand
        Get
            Return _DeviceSelectedCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_DeviceSelectedCommand, value) Then
                Return
            End If
            _DeviceSelectedCommand = value
            OnPropertyChanged(DeliveriesChangedConsts.DeviceSelectedCommand)
        End Set
    End Property
    Public Property RemoveDeviceRegistrationCommand As ICommand
        Get
            Return _RemoveDeviceRegistrationCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_RemoveDeviceRegistrationCommand, value) Then
                Return
            End If
            _RemoveDeviceRegistrationCommand = value
            OnPropertyChanged(DeliveriesChangedConsts.RemoveDeviceRegistrationCommand)
        End Set
    End Property

    Public Property DeviceDetailsVisible As Boolean
        Get
            Return _DeviceDetailsVisible
        End Get
        Set(ByVal value As Boolean)
            ' The visibility flags use plain Boolean equality, so repeated assignments of the same
            ' state cause no extra UI updates.
            If _DeviceDetailsVisible = value Then
                Return
            End If
            _DeviceDetailsVisible = value
            OnPropertyChanged(DeliveriesChangedConsts.DeviceDetailsVisible)
        End Set
    End Property

    Public Property LocationHistoryVisible As Boolean
        Get
            Return _LocationHistoryVisible
        End Get
        Set(ByVal value As Boolean)
            If _LocationHistoryVisible = value Then
                Return
            End If
            _LocationHistoryVisible = value
            OnPropertyChanged(DeliveriesChangedConsts.LocationHistoryVisible)
        End Set
    End Property

    Public Property LocationHistoryNoResultsVisible As Boolean
        Get
            Return _LocationHistoryNoResultsVisible
        End Get
        Set(ByVal value As Boolean)
            If _LocationHistoryNoResultsVisible = value Then
                Return
            End If
            _LocationHistoryNoResultsVisible = value
            OnPropertyChanged(DeliveriesChangedConsts.LocationHistoryNoResultsVisible)
        End Set
    End Property


    Public Property CurrentLocationDriverName As String
        Get
            Return _CurrentLocationDriverName
        End Get
        Set(ByVal value As String)
            If String.Equals(_CurrentLocationDriverName, value, StringComparison.Ordinal) Then Return
            _CurrentLocationDriverName = value
            OnPropertyChanged(DeliveriesChangedConsts.CurrentLocationDriverName)
        End Set
    End Property

    Public Property CurrentLocationAddress As String
        Get
            Return _CurrentLocationAddress
        End Get
        Set(ByVal value As String)
            If String.Equals(_CurrentLocationAddress, value, StringComparison.Ordinal) Then Return
            _CurrentLocationAddress = value
            OnPropertyChanged(DeliveriesChangedConsts.CurrentLocationAddress)
        End Set
    End Property

    Public Property DeviceDetailsStatusVisible As Boolean
        Get
            Return _DeviceDetailsStatusVisible
        End Get
        Set(ByVal value As Boolean)
            If _DeviceDetailsStatusVisible = value Then
                Return
            End If
            _DeviceDetailsStatusVisible = value
            OnPropertyChanged(DeliveriesChangedConsts.DeviceDetailsStatusVisible)
        End Set
    End Property
    Public Property DeviceDetailsStatus As String
        Get
            Return _DeviceDetailsStatus
        End Get
        Set(ByVal value As String)
            If String.Equals(_DeviceDetailsStatus, value, StringComparison.Ordinal) Then Return
            _DeviceDetailsStatus = value
            OnPropertyChanged(DeliveriesChangedConsts.DeviceDetailsStatus)
        End Set
    End Property
    Public Property DeviceDetailsStatusError As String
        Get
            Return _DeviceDetailsStatusError
        End Get
        Set(ByVal value As String)
            If String.Equals(_DeviceDetailsStatusError, value, StringComparison.Ordinal) Then Return
            _DeviceDetailsStatusError = value
            OnPropertyChanged(DeliveriesChangedConsts.DeviceDetailsStatusError)
        End Set
    End Property
    Public Property DeliveryAppDeviceCodeMessage As String
        Get
            Return _DeliveryAppDeviceCodeMessage
        End Get
        Set(ByVal value As String)
            If String.Equals(_DeliveryAppDeviceCodeMessage, value, StringComparison.Ordinal) Then Return
            _DeliveryAppDeviceCodeMessage = value
            OnPropertyChanged(DeliveriesChangedConsts.DeliveryAppDeviceCodeMessage)
        End Set
    End Property


    ''' <summary>
    ''' Integer comparison, so this stays at 0 until a different code is assigned.
    ''' </summary>
    Public Property SelectedDriverDeliveryAppCode As Integer
        Get
            Return _SelectedDriverDeliveryAppCode
        End Get
        Set(ByVal value As Integer)
            If _SelectedDriverDeliveryAppCode = value Then Return
            _SelectedDriverDeliveryAppCode = value
            OnPropertyChanged(DeliveriesChangedConsts.SelectedDriverDeliveryAppCode)
        End Set
    End Property

    ''' <summary>
    ''' The serializer is created before the Try, so it exists even if a later step in the
    ''' constructor throws.
    ''' </summary>
    Public Sub New()
        serializer = New JsonSerializer()
        Try
            ' The weak messenger uses this instance as recipient. Any ViewModelInitialSetupMessage
            ' sent later runs InitialSetup again. The async Sub lambda means the messenger does
            ' not wait for that setup to finish.
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me,
        Async Sub(r, x)
            Await InitialSetup()
        End Sub)
            ' The collections are created before the commands and before the initial setup at the
            ' end of the constructor, so they already exist when that setup runs.
            OpenDeliveries = New List(Of OpenDelivery)
            DriverActiveDeliveries = New List(Of OpenDelivery)
            Drivers = New ObservableCollection(Of DriverInfo)
            DriversSendOut = New ObservableCollection(Of DriverInfo)
            DriversCheckIn = New ObservableCollection(Of DriverInfo)
            OrdersToPrint = New ObservableCollection(Of Integer)
            GoogleMapsList = New List(Of GoogleMapsAddressInfo)
            ' Command parameters arrive as Object and are converted with CInt. A parameter that
            ' cannot be converted throws inside the lambda when the command runs, which is outside
            ' this constructor's Try.
            DriverSelectedCommand = New RelayCommand(Of Object)(
        Async Sub(x)
            Await DriverSelected(CInt(x))
        End Sub)
            OpenDeliveryButtonCommand = New RelayCommand(Of Object)(AddressOf OpenDeliveryButtonClicked)
            MainButtonCommand = New RelayCommand(Of Object)(
        Async Sub(x)
            ' The main button passes a string key, so this parameter is converted with CStr rather
            ' than CInt.
            Await MainButtonClicked(CStr(x))
        End Sub)
            CheckInCancelCommand = New RelayCommand(Of Object)(
        Async Sub(x)
            Await CheckInButtonCancel(CInt(x))
        End Sub)
            CheckInSettleCommand = New RelayCommand(Of Object)(
        Async Sub(x)
            Await CheckInButtonSettle(CInt(x))
        End Sub)
            CheckInSettleCashCommand = New RelayCommand(Of Object)(
        Async Sub(x)
            Await CheckInButtonSettleCash(CInt(x))
        End Sub)
            CheckInCheckInCommand = New RelayCommand(Of Object)(
        Async Sub(x)
            Await CheckInButtonCheckInOnly(CInt(x))
        End Sub)
            UndoCheckInCommand = New RelayCommand(Of Object)(
        Async Sub(x)
            Await UndoCheckIn(CInt(x))
        End Sub)
            DeviceSelectedCommand = New RelayCommand(Of Object)(
        Async Sub(x)
            Await DeviceSelected(CInt(x))
        End Sub)
            ' This command is typed Integer and only stores the chosen driver id; it calls no
            ' handler.
            NewDeviceRegistrationDriverSelectedCommand = New RelayCommand(Of Integer)(Sub(x) NewDeviceRegistrationSelectedDriverId = x)
            RemoveDeviceRegistrationCommand = New RelayCommand(Of Object)(
        Async Sub(x)
            Await RemoveDeviceRegistration(CInt(x))
        End Sub)
            ' Task.Run starts InitialSetup on a thread-pool thread, and .Result blocks until it
            ' finishes. The constructor therefore returns only after this first setup completes.
            Dim initialLoadResult As Boolean = Task.Run(Of Boolean)(
        Async Function() As Task(Of Boolean)
            Return Await InitialSetup()
        End Function).Result
        Catch ex As Exception
            ' Any failure is logged with the ".ctor" tag and construction still completes. This
            ' includes a setup exception, which .Result wraps in an AggregateException. Members
            ' assigned after the failing step keep their defaults.
            WriteErrorLog(ex, ".ctor")
        End Try

    End Sub
    ''' <summary>
    ''' Returns the Code of the first registration whose DriverId equals SelectedDriverID. Example:
    ''' with registrations {DriverId 3, Code 41} and {DriverId 5, Code 77}, driver 5 gives 77 and
    ''' driver 4 gives 0.
    ''' </summary>
    Public Function GetSelectedDeviceCode() As Integer
        Try

            ' A list that is Nothing or empty returns 0 without running the query, the same value
            ' as "no match".
            If DeliveryAppRegistrations IsNot Nothing AndAlso DeliveryAppRegistrations.Count > 0 Then
                ' DefaultIfEmpty(0) followed by FirstOrDefault yields 0 when no registration
                ' matches. If several match, the first in list order wins.
                Return DeliveryAppRegistrations.Where(Function(x) x.DriverId = Me.SelectedDriverID).Select(Function(x) x.Code).DefaultIfEmpty(0).FirstOrDefault
            End If
            Return 0
        Catch ex As Exception
            ' Errors are logged and reported as 0, so callers cannot tell a failure from a driver
            ' with no registration.
            WriteErrorLog(ex)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Flips the selection of the delivery with the given order id, then recounts the selections
    ''' and enables or disables submit.
    ''' </summary>
    Private Sub OpenDeliveryButtonClicked(ByVal orderId As Integer)
        Try


            For Each order In Me.OpenDeliveries
                ' Exit For stops after the first match, so if order ids are duplicated only the
                ' first such delivery is toggled.
                If order.OrderId = orderId Then
                    order.ButtonIsSelected = Not order.ButtonIsSelected
                    Exit For
                End If
            Next
            ' The count is rebuilt from the whole list instead of being adjusted by one, so it
            ' stays correct even when the id matches nothing. Example: two of three deliveries are
            ' selected and the third is toggled on, giving 3.
            Dim tempCount As Integer = 0
            For Each order In OpenDeliveries
                If order.ButtonIsSelected Then
                    tempCount += 1
                End If
            Next
            OpenDeliveriesSelectedButtonCount = tempCount
            ' Submit is enabled only while at least one open delivery is selected; the last
            ' deselection disables it.
            SubmitButtonEnabled = OpenDeliveriesSelectedButtonCount > 0

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub SendDeliveryOutSms()
    End Sub

    Private Sub UpdateOpenClosedButtonText()
        Try
            ' Closed state shows TT_IN with _checkInIcon; open state shows TT_Out with
            ' _deliveryIcon. Both values come from the same flag, so they always match each other.
            OpenClosedButtonText = If(OpenClosedButtonIsClosed, TT_IN, TT_Out)
            OpenClosedButtonIcon = If(OpenClosedButtonIsClosed, _checkInIcon, _deliveryIcon)

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks in every active delivery of the current driver one at a time, then reloads the lists
    ''' that depend on delivery state.
    ''' </summary>
    Private Async Function CheckInAllOrders() As Task
        Try


            ' Each CheckInDelivery call is awaited before the next order starts.
            ' SetCallCenterOrderStatus is called for each order after its check-in call returns.
            For Each order In DriverActiveDeliveries
                Dim result = Await HttpClient.CheckInDelivery(order.OrderId)
                SetCallCenterOrderStatus(order.OrderId)
            Next
            ' The reloads run only after the loop, in this order: open deliveries, active driver
            ' deliveries, drivers. The lists being iterated are not replaced while the loop is
            ' still running.
            Await GetOpenDeliveries()
            Await GetActiveDriverDeliveries()
            Await GetDrivers()
        Catch ex As Exception
            ' An exception from any single check-in ends the loop. Orders already checked in stay
            ' checked in, but the three reload calls are skipped.
            WriteErrorLog(ex)
        End Try
    End Function

End Class
