' Supplies shared view-model behaviour: key-label and caps-lock properties for an on-screen
' keyboard, pass-through read-only views of store data held by an IRepository, and helpers that
' ask other parts of the app to open a number pad, keyboard or permission override by sending
' WeakReferenceMessenger messages. The constructor resolves the repository from the Ioc container
' and registers message handlers. The read-only properties read Dataservice on every get and raise
' nothing themselves, so bindings refresh only when a handler calls OnPropertyChanged for them.
' When BaseViewModelSetupMessage arrives, location settings are awaited, the keyboard map is set,
' and then the listed read-only properties are re-announced, in that order. LoyaltyCardIsValid
' blocks its caller until the cloud service answers and reports any non-ok answer to the user as a
' notification.
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.Input
Imports LormeTia.StandardMessages

Namespace ViewModels.Base
    Partial Public MustInherit Class BaseViewModel
        Inherits CommunityToolkit.Mvvm.ComponentModel.ObservableObject

        Private Const SmsFromPhone As String = "+18005550100"


        Private _CapsLockForeground As String

        Public Property CapsLockForeground As String
            Get
                Return _CapsLockForeground
            End Get
            Set(value As String)
                ' Every label setter here follows the same pattern. The ordinal comparison makes a
                ' case-only change such as "q" to "Q" count as a change and raise PropertyChanged.
                ' An equal value, including Nothing replacing Nothing, exits without notifying, so
                ' repeated assignments cost bindings nothing.
                If String.Equals(_CapsLockForeground, value, StringComparison.Ordinal) Then Exit Property
                _CapsLockForeground = value
                OnPropertyChanged(NameOf(CapsLockForeground))
            End Set
        End Property

        Private _CapsIcon As String

        Public Property CapsIcon As String
            Get
                Return _CapsIcon
            End Get
            Set(value As String)
                If String.Equals(_CapsIcon, value, StringComparison.Ordinal) Then Exit Property
                _CapsIcon = value
                OnPropertyChanged(NameOf(CapsIcon))
            End Set
        End Property

        ''' <summary>
        ''' The Button_*_Text properties hold the caption shown on each on-screen key. They are
        ''' plain notifying strings, so whatever code sets them decides the text; the setter only
        ''' filters out unchanged values.
        ''' </summary>
        Private _Button_1_Text As String

        Public Property Button_1_Text As String
            Get
                Return _Button_1_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_1_Text, value, StringComparison.Ordinal) Then Exit Property
                _Button_1_Text = value
                OnPropertyChanged(NameOf(Button_1_Text))
            End Set
        End Property

        Private _Button_2_Text As String

        Public Property Button_2_Text As String
            Get
                Return _Button_2_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_2_Text, value, StringComparison.Ordinal) Then Exit Property
                _Button_2_Text = value
                OnPropertyChanged(NameOf(Button_2_Text))
            End Set
        End Property

        Private _Button_3_Text As String

        Public Property Button_3_Text As String
            Get
                Return _Button_3_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_3_Text, value, StringComparison.Ordinal) Then Exit Property
                _Button_3_Text = value
                OnPropertyChanged(NameOf(Button_3_Text))
            End Set
        End Property

        Private _Button_4_Text As String

        Public Property Button_4_Text As String
            Get
                Return _Button_4_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_4_Text, value, StringComparison.Ordinal) Then Exit Property
                _Button_4_Text = value
                OnPropertyChanged(NameOf(Button_4_Text))
            End Set
        End Property

        Private _Button_5_Text As String

        Public Property Button_5_Text As String
            Get
                Return _Button_5_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_5_Text, value, StringComparison.Ordinal) Then Exit Property
                _Button_5_Text = value
                OnPropertyChanged(NameOf(Button_5_Text))
            End Set
        End Property

        Private _Button_6_Text As String

        Public Property Button_6_Text As String
            Get
                Return _Button_6_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_6_Text, value, StringComparison.Ordinal) Then Exit Property
                _Button_6_Text = value
                OnPropertyChanged(NameOf(Button_6_Text))
            End Set
        End Property

        Private _Button_7_Text As String

        Public Property Button_7_Text As String
            Get
                Return _Button_7_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_7_Text, value, StringComparison.Ordinal) Then Exit Property
                _Button_7_Text = value
                OnPropertyChanged(NameOf(Button_7_Text))
            End Set
        End Property

        Private _Button_8_Text As String

        Public Property Button_8_Text As String
            Get
                Return _Button_8_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_8_Text, value, StringComparison.Ordinal) Then Exit Property
                _Button_8_Text = value
                OnPropertyChanged(NameOf(Button_8_Text))
            End Set
        End Property

        Private _Button_9_Text As String

        Public Property Button_9_Text As String
            Get
                Return _Button_9_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_9_Text, value, StringComparison.Ordinal) Then Exit Property
                _Button_9_Text = value
                OnPropertyChanged(NameOf(Button_9_Text))
            End Set
        End Property

        Private _Button_0_Text As String

        Public Property Button_0_Text As String
            Get
                Return _Button_0_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_0_Text, value, StringComparison.Ordinal) Then Exit Property
                _Button_0_Text = value
                OnPropertyChanged(NameOf(Button_0_Text))
            End Set
        End Property

        Private _Button_Q_Text As String

        Public Property Button_Q_Text As String
            Get
                Return _Button_Q_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_Q_Text, value, StringComparison.Ordinal) Then Exit Property
                _Button_Q_Text = value
                OnPropertyChanged(NameOf(Button_Q_Text))
            End Set
        End Property

        Private _Button_W_Text As String

        Public Property Button_W_Text As String
            Get
                Return _Button_W_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_W_Text, value, StringComparison.Ordinal) Then Exit Property
                _Button_W_Text = value
                OnPropertyChanged(NameOf(Button_W_Text))
            End Set
        End Property


        ''' <summary>
        ''' This is a public field rather than a property, so assigning it raises no PropertyChanged
        ''' and bindings will not refresh from it.
        ''' </summary>
        Public _cloudServiceCardInfo As CloudClient.Card

        ''' <summary>
        ''' Returns False only when building or sending the message throws, after logging the
        ''' exception; otherwise it returns True whether or not anything received the message.
        ''' </summary>
        Public Function ShowNumberPad(onScreenNumberPadType As LormeTia.Enums.OnScreenNumberPadType, headerText As String, maximumAmount As Double, minimumAmount As Double, isCurrency As Boolean) As Boolean
            ' The send is compiled only when the XAMARIN symbol is defined. In other builds the
            ' method does nothing and still returns True.
            Try
#If XAMARIN Then
                WeakReferenceMessenger.Default.Send(
                    New DisplayNumberPadMessageInfo With {.OnScreenNumberPadType = onScreenNumberPadType,
                     .MaximumAmount = maximumAmount,
                     .MinimumAmount = minimumAmount,
                    .IsCurrency = isCurrency,
                    .HeaderText = headerText})

#End If
                Return True
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Mirrors ShowNumberPad for the text keyboard. The caller's order id, item GUID and
        ''' existing text travel inside the message, so the receiver can tie the typed result back
        ''' to its source.
        ''' </summary>
        Public Function ShowKeyboard(onScreenKeyboardType As LormeTia.Enums.eOnScreenKeyboardType, headerText As String, itemNameMaximumLength As Integer, selectedItemGUID As String, existingText As String, orderId As Integer, printCustomerReceipt As Boolean) As Boolean
            Try
#If XAMARIN Then
                WeakReferenceMessenger.Default.Send(
                    New DisplayKeyboardMessageInfo With {.OnScreenKeyboardType = onScreenKeyboardType,
                     .HeaderText = headerText,
                        .ItemNameMaximumLength = itemNameMaximumLength,
                        .SelectedItemGUID = selectedItemGUID,
                        .ExistingText = existingText,
                        .OrderId = orderId,
                        .PrintCustomerReceipt = printCustomerReceipt})

#End If
                Return True
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function

        Public Function LoyaltyCardIsValid(trackData As String, merchantId As String) As Boolean
            Try

                ' Nothing arguments become empty strings before escaping, so the query string is
                ' always well formed. Reading Result on the next line blocks this thread until the
                ' request finishes.
                Dim result As Task(Of String) = Dataservice.CloudServiceClient.GetRequest("/api/loyaltycardisvalid?trackData=" & Uri.EscapeDataString(If(trackData, String.Empty)) & "&merchantId=" & Uri.EscapeDataString(If(merchantId, String.Empty)))
                Dim x As String = result.Result
                ' Normalises the reply before matching. For example, a JSON-quoted "NotFound"
                ' becomes notfound, and "OK" becomes ok. A Nothing reply makes ToLower throw,
                ' which lands in the Catch below.
                x = x.ToLower.Replace(Microsoft.VisualBasic.Strings.Chr(34), String.Empty)

                ' Only an exact ok after normalising counts as valid. Any other text, including
                ' one with surrounding whitespace, falls through to Case Else.
                Select Case x
                    Case "ok"
                        Return True
                    Case "notfound"
                        ' Sends a notification prompting activation, then reports the card as
                        ' invalid, so callers treat a missing card the same as a rejected one.
                        WeakReferenceMessenger.Default.Send(
                            New LormeTia.NotificationMessageInfo With {
                                .Message = "Loyalty Card Not Found " & trackData & " not found. Click to activate the card",
                                .MessageType = LormeTia.NotificationMessageType.Notification,
                            .Title = "Card Activation Required"})

                        Return False

                    Case Else
                        ' Unlike the match above, this message shows the raw, unnormalised reply
                        ' text.
                        WeakReferenceMessenger.Default.Send(New LormeTia.NotificationMessageInfo With {.Message = "Loyalty Card Error" & trackData & " " & result.Result, .MessageType = LormeTia.NotificationMessageType.Already_Enrolled_Letter, .Title = "Loyalty Card Error"})
                        Return False

                End Select

            Catch ex As Exception
                ' Reached when the request or the blocking wait throws (a task failure arrives
                ' wrapped in an AggregateException) or when the reply is Nothing. The user sees a
                ' generic notice, and the details go only to the error log.
                WeakReferenceMessenger.Default.Send(
                    New LormeTia.NotificationMessageInfo With {.Message = "Loyalty Card Service Error",
                    .MessageType = LormeTia.NotificationMessageType.Already_Enrolled_Letter,
                    .Title = "Loyalty Card Error"})
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function




        Public Sub PoleDisplayOutput(topLine As String, bottomLine As String, defaultText As Boolean)

        End Sub

#Region "Properties.ReadOnly"
        ''' <summary>
        ''' The pass-through properties cannot notify on their own, so this raises PropertyChanged
        ''' for each listed name and makes bindings re-read the repository's current values. A new
        ''' pass-through property must be added here to refresh after setup.
        ''' </summary>
        Private Sub CallPropertyChangedOnReadOnly()
            Try

                Me.OnPropertyChanged(NameOf(BusinessName))
                Me.OnPropertyChanged(NameOf(SeatingCharts))
                Me.OnPropertyChanged(NameOf(Users))
                Me.OnPropertyChanged(NameOf(TableStatusEnabled))
                Me.OnPropertyChanged(NameOf(HttpClient))
                Me.OnPropertyChanged(NameOf(AppTheme))
                Me.OnPropertyChanged(NameOf(BusinessDayStartTime))
                Me.OnPropertyChanged(NameOf(AgeVerificationMethods))
                Me.OnPropertyChanged(NameOf(DeliveryMapSettings))
                Me.OnPropertyChanged(NameOf(TableStatusDefinitions))
                Me.OnPropertyChanged(NameOf(OrderTypes))
                Me.OnPropertyChanged(NameOf(RemovedItemReasons))
                Me.OnPropertyChanged(NameOf(RefundReasons))
                Me.OnPropertyChanged(NameOf(PhoneFormatSettings))
                Me.OnPropertyChanged(NameOf(VoidReasons))
                Me.OnPropertyChanged(NameOf(TitleBar))
                Me.OnPropertyChanged(NameOf(CurrentUser))
                Me.OnPropertyChanged(NameOf(CurrentPermission))
                Me.OnPropertyChanged(NameOf(SeatingChartDetails))
                Me.OnPropertyChanged(NameOf(SevenShiftsSettings))
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Each property in this region reads Dataservice on every get and stores nothing here. A
        ''' value replaced in the repository reaches the UI only after PropertyChanged is raised for
        ''' that name.
        ''' </summary>
        Public ReadOnly Property BusinessName As String
            Get
                Return Dataservice.BusinessName
            End Get
        End Property

        Public ReadOnly Property SeatingCharts As ObjectModel.ObservableCollection(Of LormeTia.SeatingChart)
            Get
                Return Dataservice.SeatingCharts
            End Get
        End Property

        Public ReadOnly Property Users As List(Of LormeTia.User)
            Get
                Return Dataservice.Users
            End Get
        End Property

        Public ReadOnly Property TableStatusEnabled As Boolean
            Get
                Return Dataservice.TableStatusEnabled
            End Get
        End Property

        Public ReadOnly Property HttpClient As HttpClientAPI.Repository
            Get
                Return Dataservice.HttpClient
            End Get
        End Property

        Public ReadOnly Property AppTheme As LormeTia.AppTheme
            Get
                Return Dataservice.AppTheme
            End Get
        End Property

        Public ReadOnly Property BusinessDayStartTime As Date
            Get
                Return Dataservice.BusinessDayStartTime
            End Get
        End Property

        Public ReadOnly Property AgeVerificationMethods As List(Of LormeTia.AgeVerificationMethod)
            Get
                Return Dataservice.AgeVerificationMethods
            End Get
        End Property

        Public ReadOnly Property DeliveryMapSettings As LormeTia.DeliveryMapSettings
            Get
                Return Dataservice.DeliveryMapSettings
            End Get
        End Property

        Public ReadOnly Property TableStatusDefinitions As List(Of LormeTia.TableStatusDefinition)
            Get
                Return Dataservice.TableStatusDefinitions
            End Get
        End Property

        Public ReadOnly Property OrderTypes As List(Of LormeTia.OrderType)
            Get
                Return Dataservice.OrderTypes
            End Get
        End Property

        Public ReadOnly Property RemovedItemReasons As List(Of LormeTia.RemovedItemReason)
            Get
                Return Dataservice.RemovedItemReasons
            End Get
        End Property

        Public ReadOnly Property RefundReasons As List(Of LormeTia.RefundReason)
            Get
                Return Dataservice.RefundReasons
            End Get
        End Property

        Public ReadOnly Property PhoneFormatSettings As LormeTia.PhoneFormatSettings
            Get
                Return Dataservice.PhoneFormatSettings
            End Get
        End Property

        Public ReadOnly Property VoidReasons As List(Of LormeTia.VoidReason)
            Get
                Return Dataservice.VoidReasons
            End Get
        End Property

        Public ReadOnly Property TitleBar As LormeTia.TitleBar
            Get
                Return Dataservice.TitleBar
            End Get
        End Property

        Public ReadOnly Property CurrentUser As LormeTia.User
            Get
                Return Dataservice.CurrentUser
            End Get
        End Property

        Public ReadOnly Property CurrentPermission As LormeTia.Permission
            Get
                Return Dataservice.CurrentPermission
            End Get
        End Property

        Public ReadOnly Property SeatingChartDetails As List(Of LormeTia.SeatingChartDetail)
            Get
                Return Dataservice.SeatingChartDetails
            End Get
        End Property

        Public ReadOnly Property SevenShiftsSettings As PosExtensions.SevenShifts.SevenShiftsSettingsInfo
            Get
                Return Dataservice.SevenShiftsSettings
            End Get
        End Property

        Public ReadOnly Property UberEatsSettings As PosExtensions.UberEats.Models.UberEatsSettingsInfo
            Get
                Return Dataservice.UberEatsSettings
            End Get
        End Property

#End Region

        Private Sub SetUberEatsOrderCountTimer()

        End Sub

        ''' <summary>
        ''' GetRequiredService throws if no IRepository is registered. The Catch then only logs it,
        ''' leaving _Dataservice unset, and every pass-through property would fail on read. The
        ''' container must therefore be configured before any view model is constructed.
        ''' </summary>
        Public Sub New()
            Try
                _Dataservice = CommunityToolkit.Mvvm.DependencyInjection.Ioc.Default.GetRequiredService(Of IRepository)
                ' WeakReferenceMessenger holds this recipient weakly, so the view model can be
                ' collected without unregistering. Registering the same recipient twice for one
                ' message type throws, and this constructor registers each type once.
                WeakReferenceMessenger.Default.Register(Of LormeTia.TranslationsRaisePropertyChangedMessage)(Me, Sub(r, x) TranslationsRaisePropertyChanged())

                WeakReferenceMessenger.Default.Register(Of LormeTia.RefreshCurrentUserMessage)(Me, Sub(r, x) RefreshCurrentUser())

                ' RefreshCurrentUser raises both CurrentUser and CurrentPermission.
                WeakReferenceMessenger.Default.Register(Of LormeTia.UserPermissionUpdatedDataserviceMessage)(Me, Sub(r, x) RefreshCurrentUser())

                ' The parameterless lambda is a relaxed delegate: the recipient and message
                ' arguments are accepted and ignored.
                WeakReferenceMessenger.Default.Register(Of LormeTia.BaseViewModelSetupMessage)(Me, Sub() OnBaseViewModelSetup())

                WeakReferenceMessenger.Default.Register(Of LormeTia.StandardMessages.AppThemeUpdatedBaseViewModelMessage)(Me, Sub() OnAppThemeUpdated())

                ' The Async Sub lambda makes Execute return at the first Await. An exception
                ' thrown inside XamarinButtonClicked after that point is not caught by this
                ' constructor's Try.
                Me.XamarinButtonCommand = New RelayCommand(Of String)(Async Sub(x)
                                                                          Await XamarinButtonClicked(x)
                                                                      End Sub)

                ' The command parameter is ignored; each execution simply toggles caps lock.
                Me.CapsLockCommand = New RelayCommand(Of Object)(Sub() CapsLockClicked())

                ThemeVisible = False    'True when setup screen is displayed should display theme changes immediately.

                Task.Run(Of Boolean)(Async Function() As Task(Of Boolean)


                         End Function)

            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Runs when the Repository has loaded the store data (BaseViewModelSetupMessage): reads the
        ''' location settings, labels the keyboard and announces the read-only store data again.
        ''' </summary>
        Private Async Sub OnBaseViewModelSetup()
            Try
                ' Being an Async Sub, this handler lets the messenger's Send return at this Await,
                ' so the sender does not wait for setup to finish. Exceptions raised inside the
                ' awaited call still reach this Catch.
                Await GetLocationSettings()
                SetKeyboardMap()
                ' Runs last so that bindings re-read the read-only properties only after location
                ' settings and the keyboard map are in place.
                CallPropertyChangedOnReadOnly()
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Runs when the theme changed (AppThemeUpdatedBaseViewModelMessage), so bound colours follow.
        ''' </summary>
        Private Sub OnAppThemeUpdated()
            Try
                Me.OnPropertyChanged(NameOf(AppTheme))
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        Public Sub RefreshCurrentUser()
            'This method is called when the salesperson is changed 
            Try
                ' Both names are raised together because the registered user and permission
                ' messages signal a change that can affect either value.
                Me.OnPropertyChanged(NameOf(CurrentUser))
                Me.OnPropertyChanged(NameOf(CurrentPermission))
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        Public Sub CapsLockClicked()
            Try
                ' The flag is flipped before SetKeyboardButtons runs, so that call sees the new
                ' caps-lock state. Each click alternates between the two states.
                IsCapsLock = Not IsCapsLock
                SetKeyboardButtons()
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        Public Function GetOrderTypeName(orderTypeId As Integer) As String
            Try
                ' The lookup is a linear scan. An unknown id returns Nothing, not the fallback
                ' text, and with duplicate ids the first in list order wins. For example, id 7
                ' absent from OrderTypes gives Nothing.
                Return OrderTypes.Where(Function(x) x.OrderTypeId = orderTypeId).Select(Function(x) x.OrderType1).FirstOrDefault
            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
                ' The fallback is returned only when the query throws, for instance when
                ' OrderTypes is Nothing.
                Return "Order Type - "
            End Try
        End Function

        Public Sub ShowPermissionOverride(permissionName As String)
            Try
                ' Opening the override window is left to whichever recipient handles the message.
                ' This method reports nothing back, and a failure is only logged.
                WeakReferenceMessenger.Default.Send(New LormeTia.StandardMessages.PermissionsOverrideOpenWindowMessage With {.PermissionName = permissionName})

            Catch ex As Exception
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub











    End Class
End Namespace
