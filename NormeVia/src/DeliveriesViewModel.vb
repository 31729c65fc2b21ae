' Holds the bindable state of a delivery dispatch screen: configuration flags, driver and
' open-delivery lists, check-in and check-out panel visibility, device-registration details, map
' output text and the commands a view binds to. Nearly every public property follows one pattern:
' compare the incoming value with its backing field, leave at once if equal, otherwise store it
' and raise a change notification, so bindings hear only of real changes. SetCallCenterOrderStatus
' reads whatever DriverActiveDeliveries holds when it runs and posts two status records per
' matching order. The private helpers write failures to the error log and swallow them rather than
' rethrow.
Option Strict On

Imports System.Net.Http
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Collections.ObjectModel
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers
Imports Microsoft.AppCenter.Analytics
Imports Newtonsoft.Json

Partial Public Class DeliveriesViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Backing fields for the properties below; their setters raise change notifications, so
    ''' writing one of these fields directly updates the value without telling any bound view.
    ''' </summary>
    Private _DeliveryServiceUrl As String
    Private _DeliveryAppEnabled As Boolean
    Private _DeliveryCheckoutPrintTripTicket As Boolean
    Private _DeliveryCheckInSettleButton As Boolean
    Private _DeliveryCheckInSettleCashButton As Boolean
    Private _CheckInAllButtonEnabled As Boolean
    Private _SubmitButtonEnabled As Boolean
    ''' <summary>
    ''' As an Integer this count is compared by value, so setting the number it already holds raises
    ''' no notification.
    ''' </summary>
    Private _OpenDeliveriesSelectedButtonCount As Integer
    Private _CheckInOutVisible As Boolean
    Private _CheckOutVisible As Boolean
    Private _CheckInVisible As Boolean
    Private _GoogleMapsTripTicketHeader As String
    Private _GoogleMapsTripTicketText As String
    Private _GoogleMapsList As List(Of GoogleMapsAddressInfo)
    ''' <summary>
    ''' Order ids queued for printing; as an ObservableCollection, adds and removes made in place
    ''' notify its own listeners, while swapping in a whole new collection goes through
    ''' OrdersToPrint and raises a property notification instead.
    ''' </summary>
    Private _OrdersToPrint As ObservableCollection(Of Integer)
    Private _MainButtonCommand As System.Windows.Input.ICommand
    ''' <summary>
    ''' A Const is shared by every instance and cannot change at run time; this string is the path
    ''' data for the delivery icon.
    ''' </summary>
    Private Const _deliveryIcon As String = "M28.59,10.781h-2.242c-0.129,0-0.244,0.053-0.333,0.133c-0.716-1.143-1.457-2.058-2.032-2.633c-2-2-14-2-16,0C7.41,8.854,6.674,9.763,5.961,10.898c-0.086-0.069-0.19-0.117-0.309-0.117H3.41c-0.275,0-0.5,0.225-0.5,0.5v1.008c0,0.275,0.221,0.542,0.491,0.594l1.359,0.259c-1.174,2.619-1.866,5.877-0.778,9.14v1.938c0,0.553,0.14,1,0.313,1h2.562c0.173,0,0.313-0.447,0.313-1v-1.584c2.298,0.219,5.551,0.459,8.812,0.459c3.232,0,6.521-0.235,8.814-0.453v1.578c0,0.553,0.141,1,0.312,1h2.562c0.172,0,0.312-0.447,0.312-1l-0.002-1.938c1.087-3.261,0.397-6.516-0.775-9.134l1.392-0.265c0.271-0.052,0.491-0.318,0.491-0.594v-1.008C29.09,11.006,28.865,10.781,28.59,10.781zM7.107,18.906c-1.001,0-1.812-0.812-1.812-1.812s0.812-1.812,1.812-1.812s1.812,0.812,1.812,1.812S8.108,18.906,7.107,18.906zM5.583,13.716c0.96-2.197,2.296-3.917,3.106-4.728c0.585-0.585,3.34-1.207,7.293-1.207c3.953,0,6.708,0.622,7.293,1.207c0.811,0.811,2.146,2.53,3.106,4.728c-2.133,0.236-6.286-0.31-10.399-0.31S7.716,13.952,5.583,13.716zM24.857,18.906c-1.001,0-1.812-0.812-1.812-1.812s0.812-1.812,1.812-1.812s1.812,0.812,1.812,1.812S25.858,18.906,24.857,18.906z"
    ''' <summary>
    ''' Path data string for the check-in icon, kept as a constant like the delivery icon above.
    ''' </summary>
    Private Const _checkInIcon As String = "M 51.4375 0 A 50 50 0 0 0 0 50 A 50 50 0 0 0 100 50 A 50 50 0 0 0 51.4375 0 z M 72.28125 25.25 L 82.1875 35.15625 L 52.46875 64.84375 L 42.5625 74.75 L 32.6875 64.84375 L 17.8125 50 L 27.71875 40.09375 L 42.5625 54.9375 L 72.28125 25.25 z"
    Private _SelectedDriverName As String
    Private _SelectedDriverInfo As DriverInfo
    Private _OpenDeliveryButtonCommand As System.Windows.Input.ICommand
    Private _DriverSelectedCommand As System.Windows.Input.ICommand
    Private _SelectedDriverID As Integer
    Private _OpenDeliveries As List(Of OpenDelivery)
    ''' <summary>
    ''' SetCallCenterOrderStatus searches this list, not _OpenDeliveries, for the order it reports
    ''' on.
    ''' </summary>
    Private _DriverActiveDeliveries As List(Of OpenDelivery)
    Private _Drivers As ObservableCollection(Of DriverInfo)
    Private _DriversSendOut As ObservableCollection(Of DriverInfo)
    Private _DriversCheckIn As ObservableCollection(Of DriverInfo)
    Private _DeliveryAppRegistrations As ObservableCollection(Of DeliveryAppRegistration)
    Private _NewDeviceRegistrationVisible As Boolean
    Private _NewDeviceRegistrationSelectedDriverId As Integer
    Private _NewDeviceRegistrationDriverSelectedCommand As System.Windows.Input.ICommand
    Private _NewDeviceVerificationCode As String
    Private _MapControlVisible As Boolean
    Private _UndoCheckInCommand As System.Windows.Input.ICommand
    Private _CheckInCancelCommand As System.Windows.Input.ICommand
    Private _CheckInSettleCommand As System.Windows.Input.ICommand
    Private _CheckInSettleCashCommand As System.Windows.Input.ICommand
    Private _CheckInCheckInCommand As System.Windows.Input.ICommand
    Private _SelectedDeliveryOrderId As Integer

#Region "New Open Orders Page Stuff"
    ''' <summary>
    ''' OpenClosedButtonIsClosed's setter calls UpdateOpenClosedButtonText whenever that flag
    ''' actually changes.
    ''' </summary>
    Private _OpenClosedButtonText As String
    Private _OpenClosedButtonIcon As String
    Private _SelectedDriverGuid As String
    ''' <summary>
    ''' Location history as an ObservableCollection, so points appended in place reach a bound list
    ''' without reassigning the property.
    ''' </summary>
    Private _LocationHistory As ObservableCollection(Of MobileEntities.Models.GpsPost)
    Private _DeviceRegistrationTimeRemaining As String
    Private _GetAllDevicesPleaseWaitVisible As Boolean
    Private _DeactivateDriverDeviceButtonEnabled As Boolean
    Private _SelectedDeviceCode As Integer
    Private _DeviceSelectedCommand As System.Windows.Input.ICommand
    Private _RemoveDeviceRegistrationCommand As System.Windows.Input.ICommand
    Private _DeviceDetailsVisible As Boolean
    Private _LocationHistoryVisible As Boolean
    Private _LocationHistoryNoResultsVisible As Boolean
    Private _CurrentLocationDriverName As String
    Private _CurrentLocationAddress As String
    Private _DeviceDetailsStatusVisible As Boolean
    Private _DeviceDetailsStatus As String
    Private _DeviceDetailsStatusError As String
#End Region

    Private _DeliveryAppDeviceCodeMessage As String
    Private _SelectedDriverDeliveryAppCode As Integer

    Private _orderDriversByLastTimeOut As Boolean
    Private _deliveryTransferOrderToDriver As Boolean
    Private _businessName As String
    Private _deliveryAlertMinutes As Integer
    Private _clockedInDriversOnly As Boolean
    Private _reprintCustomerReceiptsOnDeliveryOut As Boolean
    ''' <summary>
    ''' Backing field for OpenClosedButtonIsClosed; it starts as False until the property is set.
    ''' </summary>
    Private _openClosedButtonIsClosed As Boolean

    Private deliveryServiceHttpClient As HttpClient
    Private serializer As JsonSerializer

#Region "Private Methods"
    ''' <summary>
    ''' For every entry in DriverActiveDeliveries whose OrderId equals orderId and whose
    ''' CallCenterTicketId is above zero, posts two OrderStatusUpdate records through
    ''' Dataservice.HttpClient, first DriverReturned and then OrderPaidAndClosed. Entries with a
    ''' ticket id of zero or less are skipped. If several entries share the id, each gets its own
    ''' pair. Example: orderId 42 on an entry with ticket 7 yields two posts, both carrying ticket 7
    ''' and POS order 42.
    ''' </summary>
    Private Sub SetCallCenterOrderStatus(orderId As Integer)
        ' The Try wraps the whole loop, so a Nothing list or a failing post is logged and ends the
        ' loop: entries after the failure get no updates, and if the first post of a pair throws,
        ' its second is never sent.
        Try
            For Each ord As OpenDelivery In DriverActiveDeliveries
                ' Both tests must pass; a matching order id without a positive ticket id sends
                ' nothing.
                If ord.OrderId = orderId AndAlso ord.CallCenterTicketId > 0 Then
                    ' Each record is stamped with Now at the moment it is built, marked unsynced,
                    ' and takes its store id and user name from the current Dataservice and
                    ' CurrentUser.
                    Dim updateClaim As New OrderStatusUpdate With {
                        .CallCenterTicketId = ord.CallCenterTicketId,
                        .DateTime = Now,
                        .IsSynced = False,
                        .Note = "",
                        .OrderStatusId = LormeTia.Enums.CallCenterOrderStatus.DriverReturned,
                        .PosOrderId = ord.OrderId,
                        .StoreId = Dataservice.StoreId,
                        .UserName = CurrentUser.FullNameFirstLast,
                        .CustomerInfo = ""
                    }
                    ' Posted before the closing record, so in the order of posts the return status
                    ' comes first; swapping the two calls would reverse that sequence.
                    Dataservice.HttpClient.AddOrderStatusUpdate(updateClaim)
                    Dim updateComplete As New OrderStatusUpdate With {
                        .CallCenterTicketId = ord.CallCenterTicketId,
                        .DateTime = Now,
                        .IsSynced = False,
                        .Note = "",
                        .OrderStatusId = LormeTia.Enums.CallCenterOrderStatus.OrderPaidAndClosed,
                        .PosOrderId = ord.OrderId,
                        .StoreId = Dataservice.StoreId,
                        .UserName = CurrentUser.FullNameFirstLast,
                        .CustomerInfo = ""
                    }
                    ' Moves the same ticket to the paid-and-closed status; reached only when the
                    ' preceding post did not throw.
                    Dataservice.HttpClient.AddOrderStatusUpdate(updateComplete)
                End If
            Next
        Catch ex As Exception
            ' Logging without rethrowing means the caller sees no failure and cannot tell how many
            ' of the updates were posted.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the driver chosen for a new device registration; the property setter notifies only
    ''' when the id differs, so picking the same driver twice is silent. Any exception raised by
    ''' change handlers during the assignment is logged and swallowed.
    ''' </summary>
    Private Sub NewDeviceRegistrationDriverSelected(userId As Integer)
        Try
            NewDeviceRegistrationSelectedDriverId = userId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Converts an image to a byte array with ImageConverter; being Shared, it needs no view-model
    ''' instance. On any conversion error it logs and returns Nothing, so callers must check for
    ''' Nothing before using the bytes.
    ''' </summary>
    Public Shared Function GetBytesOfImage(img As Drawing.Image) As Byte()
        Try
            Dim _imageConverter As New ImageConverter()
            ' ConvertTo returns Object, and Option Strict forbids an implicit narrowing
            ' conversion, hence the explicit DirectCast to Byte().
            Return DirectCast(_imageConverter.ConvertTo(img, GetType(Byte())), Byte())
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return Nothing
    End Function
#End Region

#Region "Properties"
    ''' <summary>
    ''' Unlike the other setters, this one calls UpdateOpenClosedButtonText before raising the
    ''' notification, so whatever that call changes is already in place when listeners are told. The
    ''' notification uses a string literal instead of NameOf, so renaming the property means editing
    ''' that string by hand.
    ''' </summary>
    Public Property OpenClosedButtonIsClosed As Boolean
        Get
            Return _openClosedButtonIsClosed
        End Get
        Set(value As Boolean)
            ' The early exit on an equal value means UpdateOpenClosedButtonText runs only on a
            ' real change.
            If _openClosedButtonIsClosed = value Then Exit Property
            _openClosedButtonIsClosed = value
            UpdateOpenClosedButtonText()
            OnPropertyChanged("OpenClosedButtonIsClosed")
        End Set
    End Property

#Region "Check In Stuff"
    ''' <summary>
    ''' String properties here use ordinal comparison: a difference in letter case alone counts as a
    ''' change and raises a notification, and Nothing is treated as different from an empty string.
    ''' </summary>
    Public Property DeliveryServiceUrl As String
        Get
            Return _DeliveryServiceUrl
        End Get
        Set(value As String)
            If String.Equals(_DeliveryServiceUrl, value, StringComparison.Ordinal) Then Exit Property
            _DeliveryServiceUrl = value
            OnPropertyChanged(NameOf(DeliveryServiceUrl))
        End Set
    End Property

    ''' <summary>
    ''' Boolean flags are compared with =, so reassigning the current value is a no-op with no
    ''' notification.
    ''' </summary>
    Public Property DeliveryAppEnabled As Boolean
        Get
            Return _DeliveryAppEnabled
        End Get
        Set(value As Boolean)
            If _DeliveryAppEnabled = value Then Exit Property
            _DeliveryAppEnabled = value
            OnPropertyChanged(NameOf(DeliveryAppEnabled))
        End Set
    End Property
    Public Property DeliveryCheckoutPrintTripTicket As Boolean
        Get
            Return _DeliveryCheckoutPrintTripTicket
        End Get
        Set(value As Boolean)
            If _DeliveryCheckoutPrintTripTicket = value Then Exit Property
            _DeliveryCheckoutPrintTripTicket = value
            OnPropertyChanged(NameOf(DeliveryCheckoutPrintTripTicket))
        End Set
    End Property

    Public Property DeliveryCheckInSettleButton As Boolean
        Get
            Return _DeliveryCheckInSettleButton
        End Get
        Set(value As Boolean)
            If _DeliveryCheckInSettleButton = value Then Exit Property
            _DeliveryCheckInSettleButton = value
            OnPropertyChanged(NameOf(DeliveryCheckInSettleButton))
        End Set
    End Property

    Public Property DeliveryCheckInSettleCashButton As Boolean
        Get
            Return _DeliveryCheckInSettleCashButton
        End Get
        Set(value As Boolean)
            If _DeliveryCheckInSettleCashButton = value Then Exit Property
            _DeliveryCheckInSettleCashButton = value
            OnPropertyChanged(NameOf(DeliveryCheckInSettleCashButton))
        End Set
    End Property

    Public Property CheckInAllButtonEnabled As Boolean
        Get
            Return _CheckInAllButtonEnabled
        End Get
        Set(value As Boolean)
            If _CheckInAllButtonEnabled = value Then Exit Property
            _CheckInAllButtonEnabled = value
            OnPropertyChanged(NameOf(CheckInAllButtonEnabled))
        End Set
    End Property
    Public Property SubmitButtonEnabled As Boolean
        Get
            Return _SubmitButtonEnabled
        End Get
        Set(value As Boolean)
            If _SubmitButtonEnabled = value Then Exit Property
            _SubmitButtonEnabled = value
            OnPropertyChanged(NameOf(SubmitButtonEnabled))
        End Set
    End Property
    Public Property OpenDeliveriesSelectedButtonCount As Integer
        Get
            Return _OpenDeliveriesSelectedButtonCount
        End Get
        Set(value As Integer)
            If _OpenDeliveriesSelectedButtonCount = value Then Exit Property
            _OpenDeliveriesSelectedButtonCount = value
            OnPropertyChanged(NameOf(OpenDeliveriesSelectedButtonCount))
        End Set
    End Property

    ''' <summary>
    ''' CheckInOutVisible, CheckOutVisible and CheckInVisible are independent; none of these setters
    ''' changes another, so callers must set each flag they want shown or hidden.
    ''' </summary>
    Public Property CheckInOutVisible As Boolean
        Get
            Return _CheckInOutVisible
        End Get
        Set(value As Boolean)
            If _CheckInOutVisible = value Then Exit Property
            _CheckInOutVisible = value
            OnPropertyChanged(NameOf(CheckInOutVisible))
        End Set
    End Property
    Public Property CheckOutVisible As Boolean
        Get
            Return _CheckOutVisible
        End Get
        Set(value As Boolean)
            If _CheckOutVisible = value Then Exit Property
            _CheckOutVisible = value
            OnPropertyChanged(NameOf(CheckOutVisible))
        End Set
    End Property

    Public Property CheckInVisible As Boolean
        Get
            Return _CheckInVisible
        End Get
        Set(value As Boolean)
            If _CheckInVisible = value Then Exit Property
            _CheckInVisible = value
            OnPropertyChanged(NameOf(CheckInVisible))
        End Set
    End Property

    ''' <summary>
    ''' Header and body text each raise their own notification, so setting both triggers two
    ''' separate view updates.
    ''' </summary>
    Public Property GoogleMapsTripTicketHeader As String
        Get
            Return _GoogleMapsTripTicketHeader
        End Get
        Set(value As String)
            If String.Equals(_GoogleMapsTripTicketHeader, value, StringComparison.Ordinal) Then Exit Property
            _GoogleMapsTripTicketHeader = value
            OnPropertyChanged(NameOf(GoogleMapsTripTicketHeader))
        End Set
    End Property

    Public Property GoogleMapsTripTicketText As String
        Get
            Return _GoogleMapsTripTicketText
        End Get
        Set(value As String)
            If String.Equals(_GoogleMapsTripTicketText, value, StringComparison.Ordinal) Then Exit Property
            _GoogleMapsTripTicketText = value
            OnPropertyChanged(NameOf(GoogleMapsTripTicketText))
        End Set
    End Property
    ''' <summary>
    ''' Object.Equals on a List compares references, so assigning a different list with the same
    ''' contents still raises a notification, while adding to or removing from the current list in
    ''' place raises none, because List(Of T) has no change events.
    ''' </summary>
    Public Property GoogleMapsList As List(Of GoogleMapsAddressInfo)
        Get
            Return _GoogleMapsList
        End Get
        Set(value As List(Of GoogleMapsAddressInfo))
            If Object.Equals(_GoogleMapsList, value) Then Exit Property
            _GoogleMapsList = value
            OnPropertyChanged(NameOf(GoogleMapsList))
        End Set
    End Property
    Public Property OrdersToPrint As ObservableCollection(Of Integer)
        Get
            Return _OrdersToPrint
        End Get
        Set(value As ObservableCollection(Of Integer))
            If Object.Equals(_OrdersToPrint, value) Then Exit Property
            _OrdersToPrint = value
            OnPropertyChanged(NameOf(OrdersToPrint))
        End Set
    End Property
    ''' <summary>
    ''' Command properties compare with Object.Equals, which is reference equality unless the
    ''' command type overrides Equals, so assigning the same command object again raises nothing.
    ''' </summary>
    Public Property MainButtonCommand As System.Windows.Input.ICommand
        Get
            Return _MainButtonCommand
        End Get
        Set(value As System.Windows.Input.ICommand)
            If Object.Equals(_MainButtonCommand, value) Then Exit Property
            _MainButtonCommand = value
            OnPropertyChanged(NameOf(MainButtonCommand))
        End Set
    End Property

    Public Property SelectedDriverName As String
        Get
            Return _SelectedDriverName
        End Get
        Set(value As String)
            If String.Equals(_SelectedDriverName, value, StringComparison.Ordinal) Then Exit Property
            _SelectedDriverName = value
            OnPropertyChanged(NameOf(SelectedDriverName))
        End Set
    End Property

    ''' <summary>
    ''' Whether a different but equal-looking DriverInfo counts as a change depends on DriverInfo's
    ''' own Equals, since Object.Equals defers to it.
    ''' </summary>
    Public Property SelectedDriverInfo As DriverInfo
        Get
            Return _SelectedDriverInfo
        End Get
        Set(value As DriverInfo)
            If Object.Equals(_SelectedDriverInfo, value) Then Exit Property
            _SelectedDriverInfo = value
            OnPropertyChanged(NameOf(SelectedDriverInfo))
        End Set
    End Property

    Public Property OpenDeliveryButtonCommand As System.Windows.Input.ICommand
        Get
            Return _OpenDeliveryButtonCommand
        End Get
        Set(value As System.Windows.Input.ICommand)
            If Object.Equals(_OpenDeliveryButtonCommand, value) Then Exit Property
            _OpenDeliveryButtonCommand = value
            OnPropertyChanged(NameOf(OpenDeliveryButtonCommand))
        End Set
    End Property

    Public Property DriverSelectedCommand As System.Windows.Input.ICommand
        Get
            Return _DriverSelectedCommand
        End Get
        Set(value As System.Windows.Input.ICommand)
            If Object.Equals(_DriverSelectedCommand, value) Then Exit Property
            _DriverSelectedCommand = value
            OnPropertyChanged(NameOf(DriverSelectedCommand))
        End Set
    End Property

    ''' <summary>
    ''' Stored apart from SelectedDriverInfo and SelectedDriverName; no setter here updates the
    ''' others, so all three must be kept in step when the selected driver changes.
    ''' </summary>
    Public Property SelectedDriverID As Integer
        Get
            Return _SelectedDriverID
        End Get
        Set(value As Integer)
            If _SelectedDriverID = value Then Exit Property
            _SelectedDriverID = value
            OnPropertyChanged(NameOf(SelectedDriverID))
        End Set
    End Property

    Public Property OpenDeliveries As List(Of OpenDelivery)
        Get
            Return _OpenDeliveries
        End Get
        Set(value As List(Of OpenDelivery))
            If Object.Equals(_OpenDeliveries, value) Then Exit Property
            _OpenDeliveries = value
            OnPropertyChanged(NameOf(OpenDeliveries))
        End Set
    End Property

    ''' <summary>
    ''' SetCallCenterOrderStatus iterates whatever list is stored here at call time, so assign the
    ''' relevant orders before calling it; a Nothing value there ends in a logged exception and no
    ''' posts.
    ''' </summary>
    Public Property DriverActiveDeliveries As List(Of OpenDelivery)
        Get
            Return _DriverActiveDeliveries
        End Get
        Set(value As List(Of OpenDelivery))
            If Object.Equals(_DriverActiveDeliveries, value) Then Exit Property
            _DriverActiveDeliveries = value
            OnPropertyChanged(NameOf(DriverActiveDeliveries))
        End Set
    End Property
    ''' <summary>
    ''' Driver collections are compared by reference, so a new collection holding the same drivers
    ''' still raises a notification, while edits made in place notify only through the collection's
    ''' own events.
    ''' </summary>
    Public Property Drivers As ObservableCollection(Of DriverInfo)
        Get
            Return _Drivers
        End Get
        Set(value As ObservableCollection(Of DriverInfo))
            If Object.Equals(_Drivers, value) Then Exit Property
            _Drivers = value
            OnPropertyChanged(NameOf(Drivers))
        End Set
    End Property
    Public Property DriversSendOut As ObservableCollection(Of DriverInfo)
        Get
            Return _DriversSendOut
        End Get
        Set(value As ObservableCollection(Of DriverInfo))
            If Object.Equals(_DriversSendOut, value) Then Exit Property
            _DriversSendOut = value
            OnPropertyChanged(NameOf(DriversSendOut))
        End Set
    End Property
    Public Property DriversCheckIn As ObservableCollection(Of DriverInfo)
        Get
            Return _DriversCheckIn
        End Get
        Set(value As ObservableCollection(Of DriverInfo))
            If Object.Equals(_DriversCheckIn, value) Then Exit Property
            _DriversCheckIn = value
            OnPropertyChanged(NameOf(DriversCheckIn))
        End Set
    End Property

    Public Property DeliveryAppRegistrations As ObservableCollection(Of DeliveryAppRegistration)
        Get
            Return _DeliveryAppRegistrations
        End Get
        Set(value As ObservableCollection(Of DeliveryAppRegistration))
            If Object.Equals(_DeliveryAppRegistrations, value) Then Exit Property
            _DeliveryAppRegistrations = value
            OnPropertyChanged(NameOf(DeliveryAppRegistrations))
        End Set
    End Property

    ''' <summary>
    ''' Hiding the registration panel does not reset NewDeviceRegistrationSelectedDriverId, which
    ''' keeps its last value until set again.
    ''' </summary>
    Public Property NewDeviceRegistrationVisible As Boolean
        Get
            Return _NewDeviceRegistrationVisible
        End Get
        Set(value As Boolean)
            If _NewDeviceRegistrationVisible = value Then Exit Property
            _NewDeviceRegistrationVisible = value
            OnPropertyChanged(NameOf(NewDeviceRegistrationVisible))
        End Set
    End Property
    Public Property NewDeviceRegistrationSelectedDriverId As Integer
        Get
            Return _NewDeviceRegistrationSelectedDriverId
        End Get
        Set(value As Integer)
            If _NewDeviceRegistrationSelectedDriverId = value Then Exit Property
            _NewDeviceRegistrationSelectedDriverId = value
            OnPropertyChanged(NameOf(NewDeviceRegistrationSelectedDriverId))
        End Set
    End Property
    Public Property NewDeviceRegistrationDriverSelectedCommand As System.Windows.Input.ICommand
        Get
            Return _NewDeviceRegistrationDriverSelectedCommand
        End Get
        Set(value As System.Windows.Input.ICommand)
            If Object.Equals(_NewDeviceRegistrationDriverSelectedCommand, value) Then Exit Property
            _NewDeviceRegistrationDriverSelectedCommand = value
            OnPropertyChanged(NameOf(NewDeviceRegistrationDriverSelectedCommand))
        End Set
    End Property

    Public Property NewDeviceVerificationCode As String
        Get
            Return _NewDeviceVerificationCode
        End Get
        Set(value As String)
            If String.Equals(_NewDeviceVerificationCode, value, StringComparison.Ordinal) Then Exit Property
            _NewDeviceVerificationCode = value
            OnPropertyChanged(NameOf(NewDeviceVerificationCode))
        End Set
    End Property

    Public Property MapControlVisible As Boolean
        Get
            Return _MapControlVisible
        End Get
        Set(value As Boolean)
            If _MapControlVisible = value Then Exit Property
            _MapControlVisible = value
            OnPropertyChanged(NameOf(MapControlVisible))
        End Set
    End Property

    ''' <summary>
    ''' The check-in commands are stored and notified like any other property; a bound control has
    ''' nothing to run until a command is assigned here.
    ''' </summary>
    Public Property UndoCheckInCommand As System.Windows.Input.ICommand
        Get
            Return _UndoCheckInCommand
        End Get
        Set(value As System.Windows.Input.ICommand)
            If Object.Equals(_UndoCheckInCommand, value) Then Exit Property
            _UndoCheckInCommand = value
            OnPropertyChanged(NameOf(UndoCheckInCommand))
        End Set
    End Property
    Public Property CheckInCancelCommand As System.Windows.Input.ICommand
        Get
            Return _CheckInCancelCommand
        End Get
        Set(value As System.Windows.Input.ICommand)
            If Object.Equals(_CheckInCancelCommand, value) Then Exit Property
            _CheckInCancelCommand = value
            OnPropertyChanged(NameOf(CheckInCancelCommand))
        End Set
    End Property

    Public Property CheckInSettleCommand As System.Windows.Input.ICommand
        Get
            Return _CheckInSettleCommand
        End Get
        Set(value As System.Windows.Input.ICommand)
            If Object.Equals(_CheckInSettleCommand, value) Then Exit Property
            _CheckInSettleCommand = value
            OnPropertyChanged(NameOf(CheckInSettleCommand))
        End Set
    End Property
#End Region

#End Region

End Class
