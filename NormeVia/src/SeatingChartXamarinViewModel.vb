' Runs a Xamarin.Forms seating-chart screen: room buttons, table buttons drawn from stencil
' geometry, and panels for a chosen table's status or open orders. The constructor wires the
' commands and messenger handlers, then InitialSetup loads settings, table status definitions, the
' room buttons and the full set of table buttons, all hidden at first. Choosing a room through
' SeatingChartSelected rebuilds ActiveSeatingChartDetails, and RefreshXamarinSeatingChart
' recolours the existing buttons by table status and shows only that room's buttons, so
' LoadXamarinSeatingChart must run first. TableSelected then does one of four things: it returns a
' table id in change-table mode, opens a status picker, starts a new order, or fills the in-use
' panel that MainButtonClicked acts on. Failures are written to ErrorLog and not rethrown.
Imports LormeTia
Imports LormeTia.StandardMessages
Imports PosExtensions.Utilities

Imports System.Collections.Concurrent
Imports System.Collections.ObjectModel
Imports System.Collections.Generic
Imports System.Linq
Imports System.Threading.Tasks
Imports System.Windows.Input
Imports System.ComponentModel

Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.DependencyInjection

Imports NormeVia.ViewModels.OrderEntry
Imports NormeVia.ViewModels
Imports PosExtensions
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Imports Xamarin.Forms
Imports Xamarin.Forms.Shapes

Imports Newtonsoft.Json

Partial Public Class SeatingChartXamarinViewModel 
    Inherits ViewModels.Base.BaseViewModel

    ''' <summary>
    ''' Holds the item-name width read from the GuestCheckItemNameWidth setting in InitialSetup.
    ''' TableSelected passes it on when it fetches a table's open orders.
    ''' </summary>
    Private _itemNameLength As Integer

    ''' <summary>
    ''' Sets the five fixed room buttons from SeatingCharts by matching SeatingChartsId 1 to 5. When
    ''' selectDefault is true, it also chooses the starting room.
    ''' </summary>
    Public Sub LoadSeatingCharts(selectDefault As Boolean)
        Try

            ' When no chart has this id, FirstOrDefault yields Nothing, GetValueOrDefault turns
            ' that into False, and the button stays visible. Only an explicit Disable = True hides
            ' it.
            Room1ButtonVisible = Not (SeatingCharts.Where(Function(x) x.SeatingChartsId = 1).Select(Function(x) x.Disable).FirstOrDefault.GetValueOrDefault)
            Room2ButtonVisible = Not (SeatingCharts.Where(Function(x) x.SeatingChartsId = 2).Select(Function(x) x.Disable).FirstOrDefault.GetValueOrDefault)
            Room3ButtonVisible = Not (SeatingCharts.Where(Function(x) x.SeatingChartsId = 3).Select(Function(x) x.Disable).FirstOrDefault.GetValueOrDefault)
            Room4ButtonVisible = Not (SeatingCharts.Where(Function(x) x.SeatingChartsId = 4).Select(Function(x) x.Disable).FirstOrDefault.GetValueOrDefault)
            Room5ButtonVisible = Not (SeatingCharts.Where(Function(x) x.SeatingChartsId = 5).Select(Function(x) x.Disable).FirstOrDefault.GetValueOrDefault)


            ' The caption is Nothing when no chart has this id.
            Room1ButtonText = SeatingCharts.Where(Function(x) x.SeatingChartsId = 1).Select(Function(x) x.ButtonCaption).FirstOrDefault
            Room2ButtonText = SeatingCharts.Where(Function(x) x.SeatingChartsId = 2).Select(Function(x) x.ButtonCaption).FirstOrDefault
            Room3ButtonText = SeatingCharts.Where(Function(x) x.SeatingChartsId = 3).Select(Function(x) x.ButtonCaption).FirstOrDefault
            Room4ButtonText = SeatingCharts.Where(Function(x) x.SeatingChartsId = 4).Select(Function(x) x.ButtonCaption).FirstOrDefault
            Room5ButtonText = SeatingCharts.Where(Function(x) x.SeatingChartsId = 5).Select(Function(x) x.ButtonCaption).FirstOrDefault

            ' The first chart flagged IsDefault wins. If no chart has that flag, room 1 is chosen.
            ' InitialSetup has already set SelectedRoomId to 1 before this call.
            If selectDefault Then
                Dim sc = SeatingCharts.Where(Function(x) x.IsDefault.GetValueOrDefault)

                If sc.Count > 0 Then
                    SelectedRoomId = sc.FirstOrDefault.SeatingChartsId
                Else
                    SelectedRoomId = SeatingCharts.Where(Function(x) x.SeatingChartsId = 1).FirstOrDefault.SeatingChartsId
                End If

            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub
    Private _XamarinSeatingChart As ConcurrentBag(Of SeatingChartButtonInfo)
    ''' <summary>
    ''' Every property below follows one pattern: it returns early when the value is equal, so no
    ''' change notification fires. Otherwise it stores the value and raises OnPropertyChanged with
    ''' the property's name. Replacing the bag is what tells the view to redraw. Enumeration order
    ''' of a ConcurrentBag is not the insertion order.
    ''' </summary>
    Public Property XamarinSeatingChart As ConcurrentBag(Of SeatingChartButtonInfo)
        Get
            Return _XamarinSeatingChart
        End Get
        Set
            ' Object.Equals compares references here, so only a different bag instance raises a
            ' notification.
            If Equals(_XamarinSeatingChart, Value) Then Return
            _XamarinSeatingChart = Value
            OnPropertyChanged(NameOf(XamarinSeatingChart))
        End Set
    End Property

    ''' <summary>
    ''' Background colour of the current room. LoadXamarinSeatingChart resets it to dark grey, and
    ''' RefreshXamarinSeatingChart sets it from the chart's BackgroundColorTop.
    ''' </summary>
    Private _XamarinRoomColor As Color
    Public Property XamarinRoomColor As Color
        Get
            Return _XamarinRoomColor
        End Get
        Set
            If _XamarinRoomColor = Value Then Return
            _XamarinRoomColor = Value
            OnPropertyChanged(NameOf(XamarinRoomColor))
        End Set
    End Property

    ''' <summary>
    ''' Builds one button model for every seating chart detail, across all rooms. It returns True on
    ''' success and False after logging an exception. Buttons start hidden, and
    ''' RefreshXamarinSeatingChart later decides which room's buttons show and what colour table
    ''' buttons get.
    ''' </summary>
    Public Function LoadXamarinSeatingChart() As Boolean

        Try
            XamarinRoomColor = Color.DarkGray
            Dim sChartInfo = New List(Of SeatingChartButtonInfo) From {}
            Dim myColorTypeConverter As New ColorTypeConverter
            Dim dSeatingChartDetails = Dataservice.SeatingChartDetails.ToList()

            For Each item As SeatingChartDetail In dSeatingChartDetails
                Dim btn As New SeatingChartButtonInfo

                ' Each string that Stencils returns for the detail's StyleKey is parsed as path
                ' markup, and the results are grouped into one geometry. A key with several paths
                ' therefore draws as one combined shape.
                Dim stencilGeometry As New GeometryGroup
                For Each item2 In Stencils.StencilFromKey(item.StyleKey)
                    stencilGeometry.Children.Add(New PathGeometryConverter().ConvertFromInvariantString(item2))
                Next

                btn.GeometryGroup = stencilGeometry
                btn.SeatingChartId = item.SeatingChartId
                ' Image-only items take their stored FillColor. Table items start grey and are
                ' recoloured by table status on refresh.
                btn.ButtonColor = If(item.ImageOnly.GetValueOrDefault, CType(myColorTypeConverter.ConvertFromInvariantString(item.FillColor), Color), Color.Gray)
                ' Width and height both come from ImageH, so every button is square. For example,
                ' PositionX 40, PositionY 80 and ImageH 60 give a 60 by 60 box at (40, 80).
                btn.Rectangle = New Xamarin.Forms.Rectangle(item.PositionX.GetValueOrDefault, item.PositionY.GetValueOrDefault, item.ImageH.GetValueOrDefault, item.ImageH.GetValueOrDefault)
                btn.X = item.PositionX.GetValueOrDefault
                btn.Y = item.PositionY.GetValueOrDefault
                btn.Width = item.ImageH.GetValueOrDefault
                btn.Height = item.ImageH.GetValueOrDefault
                btn.RoomId = item.RoomID
                btn.IsVisible = False
                ' Comparing a Nothing ImageOnly with True gives Nothing, which If treats as False,
                ' so a null flag still shows the table caption.
                btn.DisplayName = If(item.ImageOnly = True, String.Empty, item.TableCaption)
                btn.ImageOnly = item.ImageOnly.GetValueOrDefault
                sChartInfo.Add(btn)
            Next

            ' A new bag is assigned instead of the existing one being changed, so the setter
            ' raises its notification once for the whole set.
            XamarinSeatingChart = New ConcurrentBag(Of SeatingChartButtonInfo)(sChartInfo)

            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

#Region " Commands "
    ''' <summary>
    ''' The table-in-use command properties below are set once in the constructor, and each one
    ''' routes a view action to a private handler.
    ''' </summary>
    Private _TableInUseSelectOrderCommand As ICommand
    Public Property TableInUseSelectOrderCommand() As ICommand
        Get
            Return _TableInUseSelectOrderCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_TableInUseSelectOrderCommand, value) Then Return
            _TableInUseSelectOrderCommand = value
            OnPropertyChanged(NameOf(TableInUseSelectOrderCommand))
        End Set
    End Property
    Private _SeatingChartSelectedCommand As ICommand
    Public Property SeatingChartSelectedCommand As ICommand
        Get
            Return _SeatingChartSelectedCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_SeatingChartSelectedCommand, value) Then Return
            _SeatingChartSelectedCommand = value
            OnPropertyChanged(NameOf(SeatingChartSelectedCommand))
        End Set
    End Property

    Private _TableInUseSettleCommand As ICommand
    Public Property TableInUseSettleCommand As ICommand
        Get
            Return _TableInUseSettleCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_TableInUseSettleCommand, value) Then Return
            _TableInUseSettleCommand = value
            OnPropertyChanged(NameOf(TableInUseSettleCommand))
        End Set
    End Property

    Private _TableInUseRecallCommand As ICommand
    Public Property TableInUseRecallCommand() As ICommand
        Get
            Return _TableInUseRecallCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_TableInUseRecallCommand, value) Then Return
            _TableInUseRecallCommand = value
            OnPropertyChanged(NameOf(TableInUseRecallCommand))
        End Set
    End Property

    Private _MainButtonCommand As ICommand
    Public Property MainButtonCommand As ICommand
        Get
            Return _MainButtonCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_MainButtonCommand, value) Then Return
            _MainButtonCommand = value
            OnPropertyChanged(NameOf(MainButtonCommand))
        End Set
    End Property

    ''' <summary>
    ''' The async commands hand the view's parameter straight to SetTableStatus and TableSelected.
    ''' Their cancellation token is not passed on.
    ''' </summary>
    Private _TableStatusCommand As IAsyncRelayCommand
    Public Property TableStatusCommand As IAsyncRelayCommand
        Get
            Return _TableStatusCommand
        End Get
        Set(ByVal value As IAsyncRelayCommand)
            If Equals(_TableStatusCommand, value) Then Return
            _TableStatusCommand = value
            OnPropertyChanged(NameOf(TableStatusCommand))
        End Set
    End Property

    Private _TableSelectedCommand As IAsyncRelayCommand
    Public Property TableSelectedCommand As IAsyncRelayCommand
        Get
            Return _TableSelectedCommand
        End Get
        Set(ByVal value As IAsyncRelayCommand)
            If Equals(_TableSelectedCommand, value) Then Return
            _TableSelectedCommand = value
            OnPropertyChanged(NameOf(TableSelectedCommand))
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Table status definitions in the order the service returned them. GetTableStatusDefinitions
    ''' has already converted each one's colour to a Xamarin colour.
    ''' </summary>
    Private _TableStatusDefinitionsList As ConcurrentQueue(Of TableStatusDefinition)
    Public Property TableStatusDefinitionsList As ConcurrentQueue(Of TableStatusDefinition)
        Get
            Return _TableStatusDefinitionsList
        End Get
        Set
            If Equals(_TableStatusDefinitionsList, Value) Then Return
            _TableStatusDefinitionsList = Value
            OnPropertyChanged(NameOf(TableStatusDefinitionsList))
        End Set
    End Property

    ''' <summary>
    ''' Open orders for the selected table. TableSelected replaces this collection on every call, so
    ''' bindings see a fresh list each time.
    ''' </summary>
    Private _TableInUseOrders As ObservableCollection(Of OrderWithDetails)
    Public Property TableInUseOrders As ObservableCollection(Of OrderWithDetails)
        Get
            Return _TableInUseOrders
        End Get
        Set(ByVal value As ObservableCollection(Of OrderWithDetails))
            If Equals(_TableInUseOrders, value) Then Return
            _TableInUseOrders = value
            OnPropertyChanged(NameOf(TableInUseOrders))
        End Set
    End Property
    ''' <summary>
    ''' Details for the room being shown. TableSelected looks up a table's caption and status only
    ''' here, so a table from another room finds no match.
    ''' </summary>
    Private _ActiveSeatingChartDetails As ObservableCollection(Of SeatingChartDetail)
    Public Property ActiveSeatingChartDetails As ObservableCollection(Of SeatingChartDetail)
        Get
            Return _ActiveSeatingChartDetails
        End Get
        Set(ByVal value As ObservableCollection(Of SeatingChartDetail))
            If Equals(_ActiveSeatingChartDetails, value) Then Return
            _ActiveSeatingChartDetails = value
            OnPropertyChanged(NameOf(ActiveSeatingChartDetails))
        End Set
    End Property


    ''' <summary>
    ''' Loaded from the SeatingChartDisplayTimeElapsed setting in InitialSetup.
    ''' </summary>
    Private _SeatingChartDisplayTimeElapsed As Boolean
    Public Property SeatingChartDisplayTimeElapsed As Boolean
        Get
            Return _SeatingChartDisplayTimeElapsed
        End Get
        Set
            If _SeatingChartDisplayTimeElapsed = Value Then Return
            _SeatingChartDisplayTimeElapsed = Value
            OnPropertyChanged(NameOf(SeatingChartDisplayTimeElapsed))
        End Set
    End Property


    ''' <summary>
    ''' Cleared by most table and room actions. The shown handlers only ever set it to False.
    ''' </summary>
    Private _TableInUseVisible As Boolean
    Public Property TableInUseVisible As Boolean
        Get
            Return _TableInUseVisible
        End Get
        Set
            If _TableInUseVisible = Value Then Return
            _TableInUseVisible = Value
            OnPropertyChanged(NameOf(TableInUseVisible))
        End Set
    End Property
    Private _TableStatusKeyVisible As Boolean
    Public Property TableStatusKeyVisible As Boolean
        Get
            Return _TableStatusKeyVisible
        End Get
        Set
            If _TableStatusKeyVisible = Value Then Return
            _TableStatusKeyVisible = Value
            OnPropertyChanged(NameOf(TableStatusKeyVisible))
        End Set
    End Property
    ''' <summary>
    ''' Recorded by SetPermissionAndLoadRoom from the caller's flag.
    ''' </summary>
    Private _CalledFromOrderEntryScreen As Boolean
    Public Property CalledFromOrderEntryScreen As Boolean
        Get
            Return _CalledFromOrderEntryScreen
        End Get
        Set
            If _CalledFromOrderEntryScreen = Value Then Return
            _CalledFromOrderEntryScreen = Value
            OnPropertyChanged(NameOf(CalledFromOrderEntryScreen))
        End Set
    End Property

    ''' <summary>
    ''' The Room1 to Room5 visibility and text pairs are filled only by LoadSeatingCharts, and each
    ''' pair maps to SeatingChartsId 1 to 5.
    ''' </summary>
    Private _Room1ButtonVisible As Boolean
    Public Property Room1ButtonVisible As Boolean
        Get
            Return _Room1ButtonVisible
        End Get
        Set
            If _Room1ButtonVisible = Value Then Return
            _Room1ButtonVisible = Value
            OnPropertyChanged(NameOf(Room1ButtonVisible))
        End Set
    End Property

    Private _Room2ButtonVisible As Boolean
    Public Property Room2ButtonVisible As Boolean
        Get
            Return _Room2ButtonVisible
        End Get
        Set
            If _Room2ButtonVisible = Value Then Return
            _Room2ButtonVisible = Value
            OnPropertyChanged(NameOf(Room2ButtonVisible))
        End Set
    End Property
    Private _Room3ButtonVisible As Boolean
    Public Property Room3ButtonVisible As Boolean
        Get
            Return _Room3ButtonVisible
        End Get
        Set
            If _Room3ButtonVisible = Value Then Return
            _Room3ButtonVisible = Value
            OnPropertyChanged(NameOf(Room3ButtonVisible))
        End Set
    End Property

    Private _Room4ButtonVisible As Boolean
    Public Property Room4ButtonVisible As Boolean
        Get
            Return _Room4ButtonVisible
        End Get
        Set
            If _Room4ButtonVisible = Value Then Return
            _Room4ButtonVisible = Value
            OnPropertyChanged(NameOf(Room4ButtonVisible))
        End Set
    End Property

    Private _Room5ButtonVisible As Boolean
    Public Property Room5ButtonVisible As Boolean
        Get
            Return _Room5ButtonVisible
        End Get
        Set
            If _Room5ButtonVisible = Value Then Return
            _Room5ButtonVisible = Value
            OnPropertyChanged(NameOf(Room5ButtonVisible))
        End Set
    End Property


    ''' <summary>
    ''' True when the selected table has more than one open order, or when the view asks for the
    ''' list through the "vieworders" button. It turns off once an order is picked.
    ''' </summary>
    Private _TableInUseOrdersListVisible As Boolean
    Public Property TableInUseOrdersListVisible As Boolean
        Get
            Return _TableInUseOrdersListVisible
        End Get
        Set
            If _TableInUseOrdersListVisible = Value Then Return
            _TableInUseOrdersListVisible = Value
            OnPropertyChanged(NameOf(TableInUseOrdersListVisible))
        End Set
    End Property

    Private _TableStatusListVisible As Boolean
    Public Property TableStatusListVisible As Boolean
        Get
            Return _TableStatusListVisible
        End Get
        Set
            If _TableStatusListVisible = Value Then Return
            _TableStatusListVisible = Value
            OnPropertyChanged(NameOf(TableStatusListVisible))
        End Set
    End Property
    ''' <summary>
    ''' Shows the table word and the table caption, set when the status picker opens for a free
    ''' table.
    ''' </summary>
    Private _TableStatusHeader As String
    Public Property TableStatusHeader As String
        Get
            Return _TableStatusHeader
        End Get
        Set(ByVal value As String)
            If String.Equals(_TableStatusHeader, value, StringComparison.Ordinal) Then Return
            _TableStatusHeader = value
            OnPropertyChanged(NameOf(TableStatusHeader))
        End Set
    End Property

    Private _TableStatusVisible As Boolean
    Public Property TableStatusVisible As Boolean
        Get
            Return _TableStatusVisible
        End Get
        Set
            If _TableStatusVisible = Value Then Return
            _TableStatusVisible = Value
            OnPropertyChanged(NameOf(TableStatusVisible))
        End Set
    End Property

    ''' <summary>
    ''' The table id last passed to TableSelected. SetTableStatus records events against it, and the
    ''' "startnew" button reopens it.
    ''' </summary>
    Private _SelectedTableId As Integer
    Public Property SelectedTableId As Integer
        Get
            Return _SelectedTableId
        End Get
        Set
            If _SelectedTableId = Value Then Return
            _SelectedTableId = Value
            OnPropertyChanged(NameOf(SelectedTableId))
        End Set
    End Property

    ''' <summary>
    ''' Holds the status of the selected table as found in ActiveSeatingChartDetails, or 0 when the
    ''' table is not found there. SetTableStatus overwrites it with the chosen status.
    ''' </summary>
    Private _SelectedTableStatusId As Integer
    Public Property SelectedTableStatusId As Integer
        Get
            Return _SelectedTableStatusId
        End Get
        Set
            If _SelectedTableStatusId = Value Then Return
            _SelectedTableStatusId = Value
            OnPropertyChanged(NameOf(SelectedTableStatusId))
        End Set
    End Property


    Private _TableInUseText As String
    Public Property TableInUseText As String
        Get
            Return _TableInUseText
        End Get
        Set(ByVal value As String)
            If String.Equals(_TableInUseText, value, StringComparison.Ordinal) Then Return
            _TableInUseText = value
            OnPropertyChanged(NameOf(TableInUseText))
        End Set
    End Property


    Private _OrderTypeId As Integer
    Public Property OrderTypeId As Integer
        Get
            Return _OrderTypeId
        End Get
        Set
            If _OrderTypeId = Value Then Return
            _OrderTypeId = Value
            OnPropertyChanged(NameOf(OrderTypeId))
        End Set
    End Property


    ''' <summary>
    ''' The room being shown. SeatingChartSelected(2000) and SetPermissionAndLoadRoom use it to
    ''' refresh the current room again.
    ''' </summary>
    Private _SelectedRoomId As Integer
    Public Property SelectedRoomId As Integer
        Get
            Return _SelectedRoomId
        End Get
        Set
            If _SelectedRoomId = Value Then Return
            _SelectedRoomId = Value
            OnPropertyChanged(NameOf(SelectedRoomId))
        End Set
    End Property

    ''' <summary>
    ''' Decides the path TableSelected takes. In ChangeTable mode, a tap only reports the table id
    ''' and closes the page.
    ''' </summary>
    Private _CallingFunction As SeatingChartCallingFunction
    Public Property CallingFunction As SeatingChartCallingFunction
        Get
            Return _CallingFunction
        End Get
        Set
            If _CallingFunction = Value Then Return
            _CallingFunction = Value
            OnPropertyChanged(NameOf(CallingFunction))
        End Set
    End Property

    ''' <summary>
    ''' The caption properties below hold Nothing when no chart has the matching id.
    ''' </summary>
    Private _Room1ButtonText As String
    Public Property Room1ButtonText As String
        Get
            Return _Room1ButtonText
        End Get
        Set(ByVal value As String)
            If String.Equals(_Room1ButtonText, value, StringComparison.Ordinal) Then Return
            _Room1ButtonText = value
            OnPropertyChanged(NameOf(Room1ButtonText))
        End Set
    End Property

    Private _Room2ButtonText As String
    Public Property Room2ButtonText As String
        Get
            Return _Room2ButtonText
        End Get
        Set(ByVal value As String)
            If String.Equals(_Room2ButtonText, value, StringComparison.Ordinal) Then Return
            _Room2ButtonText = value
            OnPropertyChanged(NameOf(Room2ButtonText))
        End Set
    End Property

    Private _Room3ButtonText As String
    Public Property Room3ButtonText As String
        Get
            Return _Room3ButtonText
        End Get
        Set(ByVal value As String)
            If String.Equals(_Room3ButtonText, value, StringComparison.Ordinal) Then Return
            _Room3ButtonText = value
            OnPropertyChanged(NameOf(Room3ButtonText))
        End Set
    End Property

    Private _Room4ButtonText As String
    Public Property Room4ButtonText As String
        Get
            Return _Room4ButtonText
        End Get
        Set(ByVal value As String)
            If String.Equals(_Room4ButtonText, value, StringComparison.Ordinal) Then Return
            _Room4ButtonText = value
            OnPropertyChanged(NameOf(Room4ButtonText))
        End Set
    End Property

    Private _Room5ButtonText As String
    Public Property Room5ButtonText As String
        Get
            Return _Room5ButtonText
        End Get
        Set(ByVal value As String)
            If String.Equals(_Room5ButtonText, value, StringComparison.Ordinal) Then Return
            _Room5ButtonText = value
            OnPropertyChanged(NameOf(Room5ButtonText))
        End Set
    End Property



    ''' <summary>
    ''' Text block for the in-use panel. TableSelected fills its start time, order and guest counts,
    ''' and total.
    ''' </summary>
    Private _SelectedTableInfo As SelectedTableInfo
    Public Property SelectedTableInfo As SelectedTableInfo
        Get
            Return _SelectedTableInfo
        End Get
        Set
            If Equals(_SelectedTableInfo, Value) Then Return
            _SelectedTableInfo = Value
            OnPropertyChanged(NameOf(SelectedTableInfo))
        End Set
    End Property

    ''' <summary>
    ''' The order that the settle, recall, split, void, transfer and combine actions send its
    ''' TicketId for. TableSelected sets it to the table's first order, and SetActiveOrder changes
    ''' it.
    ''' </summary>
    Private _SelectedTableActiveOrder As OrderWithDetails
    Public Property SelectedTableActiveOrder As OrderWithDetails
        Get
            Return _SelectedTableActiveOrder
        End Get
        Set
            If Equals(_SelectedTableActiveOrder, Value) Then Return
            _SelectedTableActiveOrder = Value
            OnPropertyChanged(NameOf(SelectedTableActiveOrder))
        End Set
    End Property

End Class

    Partial Public Class SeatingChartXamarinViewModel

#Region "Initialization "
        ''' <summary>
        ''' The constructor registers message handlers, builds every command, and creates empty
        ''' collections and placeholder selections so bindings have objects from the start.
        ''' </summary>
        Public Sub New()
            Try

                ' WeakReferenceMessenger keeps only a weak reference to this view model. Each
                ' ViewModelInitialSetupMessage runs the whole setup again.
                WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, (Async Sub(r, x)
                                                                                                  Await InitialSetup()
                                                                                              End Sub))
                ' Button ids arrive as strings. MainButtonClicked lower-cases them before
                ' matching.
                MainButtonCommand = New RelayCommand(Of String)(Async Sub(x) Await MainButtonClicked(x))
                ' CInt converts the command parameter to a status id, so the view may pass it as a
                ' string or a number.
                TableStatusCommand = New AsyncRelayCommand(Of Object)(Function(x, token) SetTableStatus(CInt(x)))

                TableInUseSettleCommand = New RelayCommand(Of Object)(Async Sub(x) Await TableInUseSettleClicked(CInt(x)))

                TableInUseRecallCommand = New RelayCommand(Of Object)(Sub(x) TableInUseRecallClicked(CInt(x)))

                ' Picking an order from the list makes it the active order and closes the list.
                TableInUseSelectOrderCommand = New RelayCommand(Of OrderWithDetails)(AddressOf SetActiveOrder)
                ActiveSeatingChartDetails = New ObservableCollection(Of SeatingChartDetail)
                TableInUseOrders = New ObservableCollection(Of OrderWithDetails)
                SelectedTableInfo = New SelectedTableInfo()
                SelectedTableActiveOrder = New OrderWithDetails()

                ' A tap on a table passes its id as a string and never forces a new order.
                TableSelectedCommand = New AsyncRelayCommand(Of Object)(Function(x, token) TableSelected(CType(x, String), False))

                SeatingChartSelectedCommand = New RelayCommand(Of Object)(Async Sub(x) Await SeatingChartSelected(CInt(x)))

                ' Every SetPermissionAndLoadRoom message is handled as a new-order request,
                ' whatever screen sent it.
                WeakReferenceMessenger.Default.Register(Of StandardMessages.SetPermissionAndLoadRoom)(Me, (Async Sub(r, x)
                                                                                                                Await SetPermissionAndLoadRoom(x.OrderTypeId, x.CalledFromOrderEntryScreen, SeatingChartCallingFunction.NewOrder)
                                                                                                            End Sub))
                ' The Task is not awaited. Setup runs until its first Await and then the
                ' constructor returns, and InitialSetup logs its own failures.
                InitialSetup()
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Closes the table-in-use panel.
        ''' </summary>
        Private Sub TableInUseRecallClicked(ByVal orderId As Integer)
            Try
                TableInUseVisible = False

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Sub

#End Region

#Region "Select Seating Chart "
        ''' <summary>
        ''' Reloads seating chart details from the data service and then updates the buttons already
        ''' built by LoadXamarinSeatingChart. No buttons are added or removed. It returns True on
        ''' success and False after logging an exception.
        ''' </summary>
        Private Async Function RefreshXamarinSeatingChart(ByVal roomId As Integer) As Task(Of Boolean)

            Try

                ' The reload must finish before the details are read below, or the colours would
                ' reflect stale table statuses.
                Await Dataservice.RefreshSeatingChartDetails()

                Dim myColorTypeConverter As New ColorTypeConverter

                ' The room's BackgroundColorTop is treated as a colour name.
                Dim bColor = Dataservice.SeatingCharts.Where(Function(x) x.SeatingChartsId = roomId).Select(Function(x) x.BackgroundColorTop).FirstOrDefault
                XamarinRoomColor = CType(System.Drawing.Color.FromName(bColor), Color)

                ' Only this room's table buttons have statuses to look up. Image-only details are
                ' left out because their colour never changes.
                Dim dSeatingChartDetails = Dataservice.SeatingChartDetails.Where(Function(x) x.RoomID = roomId AndAlso Not x.ImageOnly.GetValueOrDefault).ToList()
                ' Every button in every room is visited. Buttons from other rooms find no detail
                ' here, so their status is the type's default, but they are hidden in the same
                ' pass.
                For Each sBtn In XamarinSeatingChart
                    Dim sDetails = dSeatingChartDetails.Where(Function(x) x.SeatingChartId = sBtn.SeatingChartId)
                    Dim tblStatus = sDetails.Select(Function(x) x.TableStatus).FirstOrDefault

                    ' SeatingChartHelpers maps the status to a colour string, taking
                    ' TableStatusEnabled into account, and the converter parses that string.
                    ' Image-only buttons keep the FillColor given at load.
                    If Not sBtn.ImageOnly Then sBtn.ButtonColor = CType(myColorTypeConverter.ConvertFromInvariantString(SeatingChartHelpers.ColorFromTableStatus(tblStatus, TableStatusEnabled)), Color)

                    ' This line is the only place buttons become visible, so a room shows nothing
                    ' until it has been refreshed.
                    sBtn.IsVisible = If(sBtn.RoomId = roomId, True, False)

                Next
                Return True
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try

        End Function
        ''' <summary>
        ''' Dispatches on a numeric id from the view. Room ids 1 to 5 switch room, 2000 refreshes
        ''' the current room, and the other listed ids close panels or open the designer. Unknown
        ''' ids do nothing.
        ''' </summary>
        Public Async Function SeatingChartSelected(ByVal seatingChartId As Integer) As Task
            Try
                Select Case seatingChartId

                    ' Sends a message asking for the seating chart designer.
                    Case 100
                        WeakReferenceMessenger.Default.Send(New MessengerSeatingChartDesigner() With {.MessageType = eMessengerSeatingChartDesigner.Designer})
                    ' Ids 500 to 503 all just close the table-in-use panel.
                    Case 500
                        TableInUseVisible = False
                    Case 501
                        TableInUseVisible = False
                    Case 502
                        TableInUseVisible = False
                    Case 503
                        TableInUseVisible = False
                    ' Id 0 closes the table status panel.
                    Case 0
                        TableStatusVisible = False
                    ' SetPermissionAndLoadRoom passes SelectedRoomId here, so on that path the
                    ' room is reloaded without changing.
                    Case 1, 2, 3, 4, 5
                        ' ActiveSeatingChartDetails is rebuilt for the room, whether or not it
                        ' was already selected, and the room is then refreshed.
                        If SelectedRoomId <> seatingChartId Then
                            'Change room
                            SelectedRoomId = seatingChartId
                        End If
                        ActiveSeatingChartDetails = New ObservableCollection(Of SeatingChartDetail)(Dataservice.SeatingChartDetails.Where(Function(x) x.RoomID = seatingChartId))

                        Await RefreshXamarinSeatingChart(seatingChartId)
                    ' Used by SetTableStatus after saving a status, so the new colour shows at
                    ' once. The list is rebuilt for SelectedRoomId unless SelectedRoomId itself
                    ' equals 2000.
                    Case 2000

                        If SelectedRoomId <> seatingChartId Then
                            ActiveSeatingChartDetails = New ObservableCollection(Of SeatingChartDetail)(Dataservice.SeatingChartDetails.Where(Function(x) x.RoomID = SelectedRoomId))
                        End If

                        Await RefreshXamarinSeatingChart(SelectedRoomId)
                    Case Else

                End Select

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

#End Region

#Region "Select Table "
        ''' <summary>
        ''' Handles a tap on a table. In change-table mode it returns the id to the caller.
        ''' Otherwise it loads the table's open orders and chooses between the status picker, a new
        ''' order and the in-use panel. The forceNewOrder flag skips both the picker and the in-use
        ''' panel.
        ''' </summary>
        Public Async Function TableSelected(ByVal Optional mobileSeatingChartId As String = "", ByVal Optional forceNewOrder As Boolean = False) As Task
            Try
                Dim fqty As Integer = 0
                Dim fTotal As Double = 0

                ' Panels and the previous order list are cleared first, so nothing from the last
                ' table shows if a later step fails.
                TableInUseOrders = New ObservableCollection(Of OrderWithDetails)
                TableStatusVisible = False
                TableStatusListVisible = False

                ' In change-table mode, no orders are loaded. The id is sent only when it is
                ' numeric, and the page is popped in either case.
                If CallingFunction = SeatingChartCallingFunction.ChangeTable Then
                    TableInUseVisible = False
                    If IsNumeric(mobileSeatingChartId) Then
                        WeakReferenceMessenger.Default.Send(Of UpdateSeatingChartId)(New UpdateSeatingChartId() With {.SeatingChartId = CInt(mobileSeatingChartId)})
                    End If
                    WeakReferenceMessenger.Default.Send(Of XamarinPopAsyncMessage)(New XamarinPopAsyncMessage)
                    Exit Function
                End If


                ' The string id is converted to Integer by Visual Basic's implicit conversion. A
                ' non-numeric value throws here and is logged by the Catch.
                Dim tableId As Integer = mobileSeatingChartId
                SelectedTableId = tableId
                ' The service is given the user and their cross-edit permission along with the
                ' table and item name width.
                Dim orders As IEnumerable(Of OrderWithDetails) = Await HttpClient.GetTableInUseOrders(tableId, _itemNameLength, CurrentUser.UserId, CurrentUser.CurrentPermission.AllowCrossEdit.GetValueOrDefault)
                TableInUseOrders = New ObservableCollection(Of OrderWithDetails)(orders)

                orders = Nothing

                ' Falls back to room 1's details when no room list has been set.
                If ActiveSeatingChartDetails Is Nothing Then
                    ActiveSeatingChartDetails = New ObservableCollection(Of SeatingChartDetail)(Dataservice.SeatingChartDetails.Where(Function(x) x.RoomID = 1))
                End If

                Dim sDetail = ActiveSeatingChartDetails.Where(Function(x) x.SeatingChartId = tableId).FirstOrDefault
                ' A table missing from the active room's details reads as status 0.
                SelectedTableStatusId = If(sDetail IsNot Nothing, sDetail.TableStatus, 0)

                ' Or evaluates both sides. With no open orders, or when a new order is forced, the
                ' table is treated as free.
                If TableInUseOrders.Count = 0 Or forceNewOrder Then

                    'no orders
                    Dim intTableStatus As Integer = Await GetNumericSetting("TableSelectionAction")

                    ' The status picker opens only when table status is enabled,
                    ' TableSelectionAction equals 1, and the call was not forced. Any other
                    ' combination starts an order straight away.
                    If Dataservice.TableStatusEnabled AndAlso intTableStatus = 1 And forceNewOrder = False Then

                        ' DefaultIfEmpty makes the header show "-" when the table is not in the
                        ' active room.
                        Dim myTableCaption = ActiveSeatingChartDetails.Where(Function(x) x.SeatingChartId = tableId).Select(Function(x) x.TableCaption).DefaultIfEmpty("-").FirstOrDefault

                        TableStatusHeader = TT_TABLE & " " & myTableCaption
                        TableStatusVisible = True
                        TableStatusListVisible = True

                    Else
                        ' Starts the order on the shared OrderEntryViewModel from the container,
                        ' using the order type stored by SetPermissionAndLoadRoom, and then
                        ' navigates to order entry.
                        Dim oe = Ioc.Default.GetRequiredService(Of OrderEntryViewModel)()
                        Await oe.StartOrder(New StartOrderArgs() With {.OrderTypeId = OrderTypeId,
                                 .SeatingChartID = tableId}, False)

                        WeakReferenceMessenger.Default.Send(Of XamarinPushMessage)(New XamarinPushMessage() With {.PageType = XamarinPageType.OrderEntry})

                        TableInUseVisible = False

                    End If

                Else
                    'Table In Use
                    TableStatusVisible = True
                    ' From here, each open order's display fields are filled while the guest count
                    ' and the grand total are summed.
                    TableStatusKeyVisible = True


                    For Each order In TableInUseOrders
                        ' Falls back to "server name error" when the order's user is not in
                        ' Dataservice.Users.
                        order.Order.OrderHeaderText = TT_SERVER & " " & Dataservice.Users.Where(Function(x) x.UserId = order.Order.UserId.GetValueOrDefault).Select(Function(x) x.FullNameFirstLast).DefaultIfEmpty("server name error").FirstOrDefault
                        order.Order.OrderTypeText = Dataservice.OrderTypes.Where(Function(x) x.OrderTypeId = order.Order.OrderTypeId.GetValueOrDefault).Select(Function(x) x.OrderType1).FirstOrDefault & " " & order.Order.OrderId
                        order.Order.OrderTypeIconData = XamlPathConstants.XamlPathOrderTypeIcon(order.Order.OrderTypeId.GetValueOrDefault)
                        ' Example: subtotal 20, delivery 0, surcharge 1, gratuity 3 and discount 2
                        ' give 22. Missing values count as 0.
                        order.Order.OrderTotal = order.Order.Subtotal.GetValueOrDefault + order.Order.DeliveryCharge.GetValueOrDefault + order.Order.SurchargeAmount.GetValueOrDefault + order.Order.GratuityAmount.GetValueOrDefault - order.Order.Discount.GetValueOrDefault
                        order.Order.AllowSettleEnabled = CurrentUser.CurrentPermission.AllowSettle.GetValueOrDefault
                        order.Order.AllowRecallEnabled = (order.Order.UserId.GetValueOrDefault = CurrentUser.UserId) Or CurrentUser.CurrentPermission.AllowCrossEdit.GetValueOrDefault

                        ' Without VAT, the three taxes are added on top. With Tax1 at 1.5 and the
                        ' others at 0, the 22 above becomes 23.5. With VAT, the total stays as
                        ' computed.
                        If Me.VatTax = False Then
                            order.Order.OrderTotal = order.Order.OrderTotal + (order.Order.Tax1.GetValueOrDefault + order.Order.Tax2.GetValueOrDefault + order.Order.Tax3.GetValueOrDefault)
                        End If

                        ' Guests and totals accumulate across all orders. Two orders with 2 and 3
                        ' guests give fqty 5.
                        fqty += order.Order.Guests.GetValueOrDefault
                        fTotal += order.Order.OrderTotal
                    Next

                    ' The table is already known to have orders on this path, so this check always
                    ' passes.
                    If TableInUseOrders.Count > 0 Then
                        ' The first order in the service's order supplies the start time.
                        Dim dStarted As String = FormatDateTime(TableInUseOrders.FirstOrDefault.Order.OrderStarted.GetValueOrDefault, DateFormat.ShortDate)

                        ' The date is shown only when the first order started on a day other than
                        ' today. Otherwise only the time appears.
                        Dim orderStarted As String = If(dStarted = FormatDateTime(Now, DateFormat.ShortDate), "", dStarted & " ")
                        Dim myTableCaption As String = ActiveSeatingChartDetails.Where(Function(x) x.SeatingChartId = tableId).Select(Function(x) x.TableCaption).FirstOrDefault
                        ' The time uses a 12-hour format with an AM/PM marker.
                        SelectedTableInfo.TimeStartedText = TT_STARTED & " " & orderStarted & Format(TableInUseOrders.FirstOrDefault.Order.OrderStarted, "hh:mm tt")
                        TableInUseText = TT_TABLE & " " & myTableCaption & " " & TT_INUSE

                        ' Singular or plural words are chosen by count. For example, 2 orders and
                        ' 5 guests give the plural order word and the plural guest word, joined by
                        ' " - ".
                        Dim displayOrdersStr As String = TableInUseOrders.Count & " " & If(TableInUseOrders.Count = 1, TT_ORDER, TT_ORDERS)
                        Dim displayGuestCountStr = fqty & " " & If(fqty = 1, TT_GUEST, TT_GUESTS)

                        SelectedTableInfo.OrderCountGuestCountText = displayOrdersStr & " - " & displayGuestCountStr
                        SelectedTableInfo.OrdersTotalText = TT_TOTAL & " " & FormatCurrency(fTotal)

                        ' The order list opens by itself only when there is more than one order to
                        ' choose from.
                        TableInUseOrdersListVisible = TableInUseOrders.Count > 1
                        SelectedTableActiveOrder = TableInUseOrders.FirstOrDefault
                    End If

                End If

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

#End Region

#Region " Private Methods "
        ''' <summary>
        ''' Formats a minute count as a short elapsed-time text. For example, 2160 gives 1.5 and
        ''' "d", 90 gives 1.5 and "h", and 60 gives 60 followed by an apostrophe, because only
        ''' counts above 60 switch to hours.
        ''' </summary>
        Private Function TimeElapsedText(ByVal minutes As Integer) As String
            Try

                Dim strTmp = ""


                ' Left of a one-letter string returns that same letter, so the unit is "d", "h" or
                ' the apostrophe.
                If minutes >= 1440 Then
                    strTmp = FormatNumber(minutes / 1440, 1) & " " & Left("d", 3)
                ElseIf minutes > 60 Then
                    strTmp = FormatNumber(minutes / 60, 1) & " " & Left("h", 3)
                Else
                    strTmp = minutes & " " & Left("'", 3)
                End If

                ' Drops a trailing ".0". For example, 1440 minutes gives "1.0 d", which becomes "1
                ' d".
                strTmp = Replace(strTmp, ".0", "")

                Return strTmp
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Makes the picked order the active one for the action buttons and closes the list.
        ''' </summary>
        Private Sub SetActiveOrder(ByVal order As OrderWithDetails)
            Try
                SelectedTableActiveOrder = order
                TableInUseOrdersListVisible = False
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

#End Region

        ''' <summary>
        ''' The order matters: the default room and settings come first, then status definitions,
        ''' then room buttons, whose default may replace room 1, then the table buttons. No room is
        ''' refreshed here, so the buttons stay hidden until SeatingChartSelected runs.
        ''' </summary>
        Public Async Function InitialSetup() As Task
            Try
                SelectedRoomId = 1  'set default room
                ' Read before any table is tapped, because TableSelected sends this width to the
                ' order service.
                _itemNameLength = Await GetNumericSetting("GuestCheckItemNameWidth")
                Me.SeatingChartDisplayTimeElapsed = Await GetBooleanSetting("SeatingChartDisplayTimeElapsed")
                Await GetTableStatusDefinitions()

                LoadSeatingCharts(True)
                LoadXamarinSeatingChart()

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        ''' <summary>
        ''' Loads the table status definitions and parses each colour string into a Xamarin colour
        ''' before publishing the list.
        ''' </summary>
        Private Async Function GetTableStatusDefinitions() As Task
            Try
                Dim myColorTypeConverter As New ColorTypeConverter
                Dim tsd = Await Dataservice.HttpClient.GetTableStatusDefinitions(False)
                For Each item In tsd
                    Dim myColor As Color = CType(myColorTypeConverter.ConvertFromInvariantString(item.Color), Color)
                    item.XamarinColor = myColor
                Next

                ' The queue keeps the converted definitions in the order the service returned
                ' them.
                TableStatusDefinitionsList = New ConcurrentQueue(Of TableStatusDefinition)(tsd)
                tsd = Nothing

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)

            End Try

        End Function

        ''' <summary>
        ''' Settles the active order and then closes the table-in-use panel.
        ''' </summary>
        Private Async Function TableInUseSettleClicked(ByVal orderId As Integer) As Task
            Try
                Await SettleOrder()
                TableInUseVisible = False

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        ''' <summary>
        ''' Loads the active order's TicketId into the settle screen, then hides the seating chart
        ''' and shows settle on the main window. The visibility switch happens only after the load
        ''' finishes.
        ''' </summary>
        Private Async Function SettleOrder() As Task
            Try
                Await ServiceReferences.SettleScreenRef.LoadOrder(SelectedTableActiveOrder.Order.TicketId, CurrentUser.UserId, 1, False, 0, False, False, False)
                ServiceReferences.MainWindowRef.SeatingChartVisible = False
                ServiceReferences.MainWindowRef.SettleVisible = True
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        ''' <summary>
        ''' Records the chosen status for the selected table as a new event with a fresh RowGuid,
        ''' the current time and the current user. It then redraws the current room.
        ''' </summary>
        Private Async Function SetTableStatus(ByVal tableStatusId As Integer) As Task
            Try
                SelectedTableStatusId = tableStatusId

                Dim evTableStatus As New TableStatusEvent With {
                    .Archived = False,
                    .IsSynced = False,
                    .RowGuid = Guid.NewGuid(),
                    .SeatingChartId = SelectedTableId,
                    .TableStatusId = SelectedTableStatusId,
                    .TimeDateStamp = Now(),
                    .UserId = CurrentUser.UserId}

                ' The refresh that follows only runs after the save is awaited, so the reloaded
                ' details can include the new status.
                Await Dataservice.HttpClient.SaveTableStatusEvent(evTableStatus)
                ' Id 2000 means refresh the current room without switching.
                Await SeatingChartSelected(2000)

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        ''' <summary>
        ''' Runs the in-use panel buttons. Each action closes the status panel after it runs, and
        ''' most actions send a message carrying SelectedTableActiveOrder's TicketId. An unmatched
        ''' id does nothing.
        ''' </summary>
        Public Async Function MainButtonClicked(ByVal id As String) As Task
            Try

                ' Matching is case-insensitive because the id is lower-cased first.
                Select Case id.ToLower
                    Case "vieworders"
                        TableInUseOrdersListVisible = True
                    Case "hidedetails"
                        TableStatusVisible = False
                    Case "startnew"
                        ' The Integer id becomes a string for TableSelected, and forceNewOrder
                        ' skips both the status picker and the in-use panel.
                        Await TableSelected(SelectedTableId, True)
                        TableStatusVisible = False

                    Case "recall"
                        WeakReferenceMessenger.Default.Send(Of RecallOrderMessage)(New RecallOrderMessage() With {.OrderId = SelectedTableActiveOrder.Order.TicketId})
                        TableStatusVisible = False

                    Case "settle"
                        Await SettleOrder()
                        TableStatusVisible = False

                    Case "split"
                        WeakReferenceMessenger.Default.Send(Of SplitFromSeatingChartMessage)(New SplitFromSeatingChartMessage() With {.OrderId = SelectedTableActiveOrder.Order.TicketId})
                        TableStatusVisible = False

                    Case "void"
                        WeakReferenceMessenger.Default.Send(Of VoidFromSeatingChartMessage)(New VoidFromSeatingChartMessage() With {.OrderId = SelectedTableActiveOrder.Order.TicketId})
                        TableStatusVisible = False

                    Case "transfer"
                        WeakReferenceMessenger.Default.Send(Of TransferFromSeatingChartMessage)(New TransferFromSeatingChartMessage() With {.OrderId = SelectedTableActiveOrder.Order.TicketId})
                        TableStatusVisible = False

                    Case "combine"
                        WeakReferenceMessenger.Default.Send(Of CombineFromSeatingChartMessage)(New CombineFromSeatingChartMessage() With {.OrderId = SelectedTableActiveOrder.Order.TicketId})
                        TableStatusVisible = False

                    Case "checkin"
                        WeakReferenceMessenger.Default.Send(Of MessengerSeatingChartDesigner)(New MessengerSeatingChartDesigner() With {.MessageType = eMessengerSeatingChartDesigner.CheckIn})
                        TableStatusVisible = False

                    Case Else

                End Select

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

        ''' <summary>
        ''' Prepares the screen for a caller: it stores the calling mode, order type and source
        ''' flag, hides both panels, and reloads the current room.
        ''' </summary>
        Public Async Function SetPermissionAndLoadRoom(ByVal orderTypeId As Integer, ByVal fromOrderEntryScreen As Boolean, ByVal seatingChartCallingFunction As SeatingChartCallingFunction) As Task
            Try

                CallingFunction = seatingChartCallingFunction
                TableStatusVisible = False
                Me.OrderTypeId = orderTypeId
                CalledFromOrderEntryScreen = fromOrderEntryScreen
                TableInUseVisible = False
                ' Reloading through the room's own id rebuilds ActiveSeatingChartDetails and the
                ' button colours for the room that is already selected.
                Await SeatingChartSelected(SelectedRoomId)

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

    End Class
