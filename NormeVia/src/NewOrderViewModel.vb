' Builds the list of order-type buttons offered for a new order and passes the chosen order type
' to the rest of the app through the messenger. The constructor registers for the initial-setup
' message, wires the selection command, then runs InitialSetup once itself, and every later setup
' message reruns it. InitialSetup resets the button colours and rebuilds the list from
' Dataservice.OrderTypes. GetOrderTypes sorts the types by button position, gives each an icon and
' drops those marked hidden in the registry. A selection arrives either as an object through the
' command or as an id through OrderTypeSelectedMaui, and both paths end in OrderTypeSelected.
Imports System.Collections.Concurrent
Imports System.Runtime.CompilerServices
Imports System.Windows.Input
Imports LormeTia.StandardMessages
Imports LormeTia
Imports LormeTia.Enums
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers
Imports PosExtensions
Imports PosExtensions.Utilities
Imports NormeVia.ViewModels.Base

Public Class NewOrderViewModel
    Inherits BaseViewModel


#Region "New Order Properties"
    Private _OrderTypesListCount As Integer
    Private _OrderTypeSelectedCommand As ICommand
    Private _OrderTypeSelectedMauiCommand As ICommand
    ''' <summary>
    ''' Holds only the visible order types, in button-position order; GetOrderTypes replaces the
    ''' whole queue rather than changing it, so the setter raises the change notice for the binding.
    ''' </summary>
    Private _OrderTypesListEnabled As ConcurrentQueue(Of LormeTia.OrderType)
    Private _OrderTypeBackground As String
    Private _OrderTypeForeground As String

    Public Property OrderTypesListCount As Integer
        Get
            Return _OrderTypesListCount
        End Get
        Set(value As Integer)
            If _OrderTypesListCount = value Then Return
            _OrderTypesListCount = value
            OnPropertyChanged(NameOf(OrderTypesListCount))
        End Set
    End Property

    Public Property OrderTypeSelectedCommand As ICommand
        Get
            Return _OrderTypeSelectedCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_OrderTypeSelectedCommand, value) Then Return
            _OrderTypeSelectedCommand = value
            OnPropertyChanged(NameOf(OrderTypeSelectedCommand))
        End Set
    End Property

    Public Property OrderTypeSelectedMauiCommand As ICommand
        Get
            Return _OrderTypeSelectedMauiCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_OrderTypeSelectedMauiCommand, value) Then Return
            _OrderTypeSelectedMauiCommand = value
            OnPropertyChanged(NameOf(OrderTypeSelectedMauiCommand))
        End Set
    End Property

    Public Property OrderTypesListEnabled As ConcurrentQueue(Of LormeTia.OrderType)
        Get
            Return _OrderTypesListEnabled
        End Get
        Set(value As ConcurrentQueue(Of LormeTia.OrderType))
            If Object.Equals(_OrderTypesListEnabled, value) Then Return
            _OrderTypesListEnabled = value
            OnPropertyChanged(NameOf(OrderTypesListEnabled))
        End Set
    End Property

    Public Property OrderTypeBackground As String
        Get
            Return _OrderTypeBackground
        End Get
        Set(value As String)
            ' The comparison is ordinal, so the notice is raised only when the text itself
            ' changes.
            If String.Equals(_OrderTypeBackground, value, StringComparison.Ordinal) Then Return
            _OrderTypeBackground = value
            OnPropertyChanged(NameOf(OrderTypeBackground))
        End Set
    End Property

    Public Property OrderTypeForeground As String
        Get
            Return _OrderTypeForeground
        End Get
        Set(value As String)
            If String.Equals(_OrderTypeForeground, value, StringComparison.Ordinal) Then Return
            _OrderTypeForeground = value
            OnPropertyChanged(NameOf(OrderTypeForeground))
        End Set
    End Property
#End Region

    Public Sub New()
        Try
            ' The handler ignores the recipient and the message and simply reruns InitialSetup,
            ' which rebuilds the colours and the list.
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Sub(r, x) InitialSetup())
            ' The command passes its bound parameter to OrderTypeSelected as the order type and
            ' drops the Boolean result.
            OrderTypeSelectedCommand = New RelayCommand(Of Object)(AddressOf OrderTypeSelected)

            ' Running setup here fills the list at construction, without waiting for the first
            ' setup message.
            InitialSetup()

        Catch ex As Exception
            ' Any failure is logged and swallowed, so the view model may be left partly set up.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Public Sub InitialSetup()
        Try
            ' The background comes from the current theme, while the foreground is always white.
            OrderTypeBackground = Dataservice.AppTheme.NewOrderButtons
            OrderTypeForeground = "#FFFFFF"
            GetOrderTypes()
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub GetOrderTypes()
        Try
            ' Reassigned on every pass before it is read, so no value carries over from one order
            ' type to the next.
            Dim regKeyValue As String = ""

            Dim otList As New List(Of LormeTia.OrderType)
            Dim sortedOT = From OrderType In Dataservice.OrderTypes Order By OrderType.ButtonPosition
            For Each orderType In sortedOT


                If Not SettingsHelpers.StartupParameters.IsAndroidDevice Then
                    ' Off Android, a registry value keyed by the order type id decides visibility;
                    ' on Android every type is kept.
                    regKeyValue = SettingsHelpers.RegistryHelpers.RegRead("OrderTypes\Hide", orderType.OrderTypeId.ToString)
                Else
                    regKeyValue = "0"
                End If

                With orderType
                    ' On Android a type named shopify, in any letter case, gets a single font
                    ' glyph as its icon; every other case gets the path data for its id. The icon
                    ' is set before the hide check, so hidden types get one as well.
                    If SettingsHelpers.StartupParameters.IsAndroidDevice AndAlso orderType.OrderType1.ToLower = "shopify" Then
                        .OrderTypeIconData = ChrW(62096).ToString()
                    Else
                        .OrderTypeIconData = XamlPathConstants.XamlPathOrderTypeIcon(orderType.OrderTypeId)
                    End If
                End With

                ' Only a value of exactly "1" hides the button; any other value keeps it.
                If Not regKeyValue = "1" Then otList.Add(orderType)
            Next

            ' OrderBy is stable, so types with equal positions keep their order, and the queue
            ' enumerates in that same order.
            OrderTypesListEnabled = New ConcurrentQueue(Of LormeTia.OrderType)(otList.OrderBy(Function(x) x.ButtonPosition))
            otList = Nothing
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Function OrderTypeSelectedMaui(orderTypeId As Integer) As Boolean
        Try
            ' An id that is not in the list gives Nothing, so OrderTypeSelected fails in its own
            ' handler and returns False; if the list itself is Nothing, the failure is caught here
            ' instead.
            Dim orderTypeSelected = OrderTypesListEnabled.Where(Function(x) x.OrderTypeId = orderTypeId).FirstOrDefault
            OrderTypeSelectedMaui = Me.OrderTypeSelected(orderTypeSelected)
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            OrderTypeSelectedMaui = False
        End Try
    End Function

    Function OrderTypeSelected(orderType As LormeTia.OrderType) As Boolean
        ' Returns True only when the keyboard step and both messages complete; the name keyboard
        ' is opened before the selection is announced.
        Try
            'Check to see if the QS Namer is turned on so the we can open the keyboard
            If orderType.QSCustomerNamePrompt = True Then
                'Open the Keyboard so that we can enter the customer name
                ShowKeyboard(eOnScreenKeyboardType.CustomerNamePrompt, "ENTER THE CUSTOMER NAME", 20, "", "", 0, False)
            End If

            ' Listeners receive the chosen order type in the message; the hide message follows so
            ' that the order screen is left uncovered.
            WeakReferenceMessenger.Default.Send(Of StandardMessages.OrderTypeSelected)(New StandardMessages.OrderTypeSelected With {.OrderType = orderType})

            'Hide any fullscreen views
            WeakReferenceMessenger.Default.Send(New OrdersListHideCenterScreensMessage)

            OrderTypeSelected = True
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            OrderTypeSelected = False
        End Try
    End Function
End Class
