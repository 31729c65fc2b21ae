' Builds the row of transaction buttons for the main sales screen and carries out the action of
' whichever button is pressed. SetButtonTextAndVisibility rebuilds TransactionButtons from
' Dataservice.UiTransactionButtons, keeping only the buttons the current user's permissions allow,
' and then gives each kept button its caption. A press runs MainButtonCommand with the button id,
' which calls TransactionTypeSelected. That awaits the click handler, where an override prompt may
' stop the action; otherwise the handler opens, toggles or loads the matching screen.
' SetButtonTextAndVisibility needs CurrentUser.CurrentPermission to be set first; if it is
' Nothing, only the Deliveries button is kept.
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports LormeTia
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers
Imports PosExtensions
Imports PosExtensions.CreditCardHelpers
Imports LormeTia.StandardMessages

Partial Public Class TransactionButtonsViewModel
    Inherits BaseViewModel

#Region "Properties"


    Private _TransactionButtons As ObservableCollection(Of uiTransactionButton)

    ''' <summary>
    ''' The setter compares with Object.Equals, which is a reference comparison for a collection.
    ''' Assigning a new collection therefore always raises PropertyChanged so the view rebinds,
    ''' while assigning the same instance again does nothing.
    ''' </summary>
    Public Property TransactionButtons As ObservableCollection(Of uiTransactionButton)
        Get
            Return _TransactionButtons
        End Get
        Set
            If Equals(_TransactionButtons, value) = False Then
                _TransactionButtons = value
                OnPropertyChanged(NameOf(TransactionButtons))
            End If
        End Set
    End Property

    Private _MainButtonCommand As ICommand
    Public Property MainButtonCommand As ICommand
        Get

            Return _MainButtonCommand
        End Get
        Set
            If Equals(_MainButtonCommand, value) = False Then
                _MainButtonCommand = value
                OnPropertyChanged(NameOf(MainButtonCommand))
            End If
        End Set
    End Property

    Private _UberEatsPendingOrdersCount As Integer
    Public Property UberEatsPendingOrdersCount As Integer
        Get
            Return _UberEatsPendingOrdersCount
        End Get
        Set(value As Integer)
            If _UberEatsPendingOrdersCount <> value Then
                _UberEatsPendingOrdersCount = value
                OnPropertyChanged(NameOf(UberEatsPendingOrdersCount))
            End If
        End Set
    End Property

    Private _UberEatsButtonOpacity As Double
    Public Property UberEatsButtonOpacity As Double
        Get
            Return _UberEatsButtonOpacity
        End Get
        Set(value As Double)
            If _UberEatsButtonOpacity <> value Then
                _UberEatsButtonOpacity = value
                OnPropertyChanged(NameOf(UberEatsButtonOpacity))
            End If
        End Set
    End Property


    Private _UberEatsButtonBackground As String
    Public Property UberEatsButtonBackground As String
        Get
            Return _UberEatsButtonBackground
        End Get
        Set(value As String)
            ' The comparison is ordinal, so a value that differs only in letter case still counts
            ' as a change and raises PropertyChanged.
            If String.Equals(_UberEatsButtonBackground, value, StringComparison.Ordinal) = False Then
                _UberEatsButtonBackground = value
                OnPropertyChanged(NameOf(UberEatsButtonBackground))
            End If

        End Set
    End Property

#End Region

#Region "Ctor"
    Public Sub New()
        Try
            TransactionButtons = New ObservableCollection(Of uiTransactionButton)

            ' The command parameter goes through CInt, so it must be a button id that converts to
            ' Integer. Because the lambda is an Async Sub, Execute returns before the handler
            ' finishes.
            MainButtonCommand = New RelayCommand(Of Object)(Async Sub(x) Await TransactionTypeSelected(CInt(x)))

        Catch ex As Exception
            ' If construction fails, the error is only logged, and any property not yet assigned
            ' stays Nothing.
            WriteErrorLog(ex)
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Rebuilds the visible button list and sets the captions. Call it again whenever the user or
    ''' their permissions change.
    ''' </summary>
    Public Sub SetButtonTextAndVisibility()
        Try

            ' A fresh collection on each call means repeated calls never pile up duplicates, and
            ' the setter's change notification refreshes the bound view.
            TransactionButtons = New ObservableCollection(Of uiTransactionButton)

            ' Kept buttons stay in the same order as the source list.
            For Each Button In Dataservice.UiTransactionButtons
                ' Deliveries is added with no permission check, even when CurrentPermission is
                ' Nothing.
                If Button.ButtonId = PosExtensions.ButtonId.Deliveries Then
                    TransactionButtons.Add(Button)
                End If

                ' Each permission button is kept when its own permission is True, or when
                ' AllowOverride is True on a non-Android device. For example, AllowHouseAccounts =
                ' False with AllowOverride = True on a desktop gives Not(False OrElse False OrElse
                ' False), which is True, so the button shows and the press is checked later by
                ' VerifyPermissionOverride. If AllowOverride is Nothing, the inner expression ends
                ' up True, its negation is False, and the button is hidden.
                If Button.ButtonId = PosExtensions.ButtonId.CustomerAccount AndAlso CurrentUser.CurrentPermission IsNot Nothing AndAlso
                (CurrentUser.CurrentPermission.AllowHouseAccounts OrElse Not (CurrentUser.CurrentPermission.AllowOverride = False OrElse StartupParameters.IsAndroidDevice() OrElse CurrentUser.CurrentPermission.AllowOverride Is Nothing)) Then
                    TransactionButtons.Add(Button)
                End If

                If Button.ButtonId = PosExtensions.ButtonId.GiftCard AndAlso CurrentUser.CurrentPermission IsNot Nothing AndAlso
                (CurrentUser.CurrentPermission.AllowGiftCards OrElse Not (CurrentUser.CurrentPermission.AllowOverride = False OrElse StartupParameters.IsAndroidDevice() OrElse CurrentUser.CurrentPermission.AllowOverride Is Nothing)) Then
                    TransactionButtons.Add(Button)
                End If

                If Button.ButtonId = PosExtensions.ButtonId.NoSale AndAlso CurrentUser.CurrentPermission IsNot Nothing AndAlso
                (CurrentUser.CurrentPermission.AllowNoSale OrElse Not (CurrentUser.CurrentPermission.AllowOverride = False OrElse StartupParameters.IsAndroidDevice() OrElse CurrentUser.CurrentPermission.AllowOverride Is Nothing)) Then
                    TransactionButtons.Add(Button)
                End If

                If Button.ButtonId = PosExtensions.ButtonId.Payout AndAlso CurrentUser.CurrentPermission IsNot Nothing AndAlso
                (CurrentUser.CurrentPermission.AllowPayouts OrElse Not (CurrentUser.CurrentPermission.AllowOverride = False OrElse StartupParameters.IsAndroidDevice() OrElse CurrentUser.CurrentPermission.AllowOverride Is Nothing)) Then
                    TransactionButtons.Add(Button)
                End If

                If Button.ButtonId = PosExtensions.ButtonId.Refund AndAlso CurrentUser.CurrentPermission IsNot Nothing AndAlso
                 (CurrentUser.CurrentPermission.AllowRefund OrElse Not (CurrentUser.CurrentPermission.AllowOverride = False OrElse StartupParameters.IsAndroidDevice() OrElse CurrentUser.CurrentPermission.AllowOverride Is Nothing)) Then
                    TransactionButtons.Add(Button)
                End If

                If Button.ButtonId = PosExtensions.ButtonId.CreditCard AndAlso CurrentUser.CurrentPermission IsNot Nothing AndAlso
                (CurrentUser.CurrentPermission.AllowCreditCardAdjust OrElse Not (CurrentUser.CurrentPermission.AllowOverride = False OrElse StartupParameters.IsAndroidDevice() OrElse CurrentUser.CurrentPermission.AllowOverride Is Nothing)) Then
                    TransactionButtons.Add(Button)
                End If

                If Button.ButtonId = PosExtensions.ButtonId.ManageTables AndAlso CurrentUser.CurrentPermission IsNot Nothing AndAlso
                (CurrentUser.CurrentPermission.AllowTableManagement OrElse Not (CurrentUser.CurrentPermission.AllowOverride = False OrElse StartupParameters.IsAndroidDevice() OrElse CurrentUser.CurrentPermission.AllowOverride Is Nothing)) Then
                    TransactionButtons.Add(Button)
                End If

                If Button.ButtonId = PosExtensions.ButtonId.CallCenterMessages AndAlso CurrentUser.CurrentPermission IsNot Nothing AndAlso
                (CurrentUser.CurrentPermission.AllowCallCenterMessages OrElse Not (CurrentUser.CurrentPermission.AllowOverride = False OrElse StartupParameters.IsAndroidDevice() OrElse CurrentUser.CurrentPermission.AllowOverride Is Nothing)) Then
                    TransactionButtons.Add(Button)
                End If

                If Button.ButtonId = PosExtensions.ButtonId.UberEats AndAlso CurrentUser.CurrentPermission IsNot Nothing AndAlso
                (CurrentUser.CurrentPermission.AllowUberEats OrElse Not (CurrentUser.CurrentPermission.AllowOverride = False OrElse StartupParameters.IsAndroidDevice() OrElse CurrentUser.CurrentPermission.AllowOverride Is Nothing)) Then
                    ' The flag is set only on a button that passes the filter, so a filtered-out
                    ' UberEats entry is left unmarked.
                    Button.IsUberEatsButton = True
                    TransactionButtons.Add(Button)
                End If
            Next

            ' Captions are set after filtering, so only the kept buttons are touched.
            For Each button In TransactionButtons
                Select Case button.ButtonId
                    Case PosExtensions.ButtonId.Deliveries
                        button.ButtonCaption = TT_DELIVERIES
                    Case PosExtensions.ButtonId.CustomerAccount
                        button.ButtonCaption = TT_CUSTOMERACCOUNT
                    Case PosExtensions.ButtonId.GiftCard
                        button.ButtonCaption = TT_GIFTCARD
                    Case PosExtensions.ButtonId.NoSale
                        button.ButtonCaption = TT_NOSALE
                    Case PosExtensions.ButtonId.Payout
                        button.ButtonCaption = TT_PAYOUT
                    Case PosExtensions.ButtonId.CreditCard
                        button.ButtonCaption = TT_CREDITCARDS
                    Case PosExtensions.ButtonId.Refund
                        button.ButtonCaption = TT_REFUND
                    Case PosExtensions.ButtonId.ManageTables
                        button.ButtonCaption = TT_MANAGETABLES
                    Case PosExtensions.ButtonId.CallCenterMessages
                        button.ButtonCaption = TT_CALLCENTERMESSAGES
                    Case PosExtensions.ButtonId.UberEats
                        ' Unlike the other cases, this caption is a fixed literal rather than a
                        ' TT_ constant.
                        button.ButtonCaption = "UBER EATS"
                End Select
            Next
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns whether the pressed button's action may go ahead. An id with no case here, such as
    ''' Deliveries, returns True.
    ''' </summary>
    Private Function VerifyPermissionOverride(id As Integer) As Boolean
        Try
            ' The flag is reset to True before each check, so a refusal from an earlier prompt
            ' cannot block this press. It is left True when the user already holds the permission.
            Dataservice.PermissionOverrideValue = True
            Select Case id
                Case PosExtensions.ButtonId.CustomerAccount
                    ' If CurrentPermission is Nothing, this throws, and the Catch returns False,
                    ' which blocks the action.
                    If CurrentUser.CurrentPermission.AllowHouseAccounts = False Then
                        ShowPermissionOverride("AllowHouseAccounts")
                    End If
                Case PosExtensions.ButtonId.GiftCard
                    If CurrentUser.CurrentPermission.AllowGiftCards = False Then
                        ShowPermissionOverride("AllowGiftCards")
                    End If
                Case PosExtensions.ButtonId.NoSale
                    If CurrentUser.CurrentPermission.AllowNoSale = False Then
                        ShowPermissionOverride("AllowNoSale")
                    End If
                Case PosExtensions.ButtonId.Payout
                    If CurrentUser.CurrentPermission.AllowPayouts = False Then
                        ShowPermissionOverride("AllowPayouts")
                    End If
                Case PosExtensions.ButtonId.Refund
                    If CurrentUser.CurrentPermission.AllowRefund = False Then
                        ShowPermissionOverride("AllowRefund")
                    End If
                Case PosExtensions.ButtonId.CreditCard
                    If CurrentUser.CurrentPermission.AllowCreditCardAdjust = False Then
                        ShowPermissionOverride("AllowCreditCardAdjust")
                    End If
                Case PosExtensions.ButtonId.ManageTables
                    If CurrentUser.CurrentPermission.AllowTableManagement = False Then
                        ShowPermissionOverride("AllowTableManagement")
                    End If
                Case PosExtensions.ButtonId.CallCenterMessages
                    If CurrentUser.CurrentPermission.AllowCallCenterMessages = False Then
                        ShowPermissionOverride("AllowCallCenterMessages")
                    End If
                Case PosExtensions.ButtonId.UberEats
                    If CurrentUser.CurrentPermission.AllowUberEats = False Then
                        ShowPermissionOverride("AllowUberEats")
                    End If
            End Select

            ' The result is whatever PermissionOverrideValue holds after any
            ' ShowPermissionOverride call above has run.
            Return Dataservice.PermissionOverrideValue
        Catch ex As Exception
            WriteErrorLog(ex)
            ' On any error, the answer is False, so the click handler stops before opening a
            ' screen.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' This is the command's target. It runs the button action and then tells the orders list to
    ''' hide its center screens.
    ''' </summary>
    Private Async Function TransactionTypeSelected(buttonId As Integer) As Task
        Try
            Await TransactionButtons_OnTransactionButtonClick(buttonId)

            ' The message is sent even when the handler stopped early or logged an error, because
            ' the handler catches its own exceptions.
            WeakReferenceMessenger.Default.Send(New OrdersListHideCenterScreensMessage())

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Performs the action for button id. Exceptions are logged, and whatever screen state was
    ''' reached before the error remains.
    ''' </summary>
    Private Async Function TransactionButtons_OnTransactionButtonClick(id As Integer) As Task
        Try
            ' The prompt is shown only when AllowOverride is True on a non-Android device, which
            ' is exactly the case where SetButtonTextAndVisibility shows buttons without their own
            ' permission. With AllowOverride False or Nothing, or on Android, the action runs
            ' without a check.
            If (CurrentUser.CurrentPermission.AllowOverride) Is Nothing OrElse CurrentUser.CurrentPermission.AllowOverride = True Then
                If StartupParameters.IsAndroidDevice() = False AndAlso CurrentUser.CurrentPermission.AllowOverride IsNot Nothing AndAlso Not VerifyPermissionOverride(id) Then Exit Function
            End If

            ' Deliveries is a toggle, so it skips the blanket hide; it hides the other screens
            ' itself only when opening.
            If id <> PosExtensions.ButtonId.Deliveries Then
                MainWindowRef().HideCenterScreens()
            End If

            Select Case id
                Case PosExtensions.ButtonId.Deliveries
                    ' Pressing Deliveries while it is already visible just closes it.
                    If Not MainWindowRef().DeliveriesVisible Then
                        ' The lazy-load message is sent before DeliveriesRef is used, and the hide
                        ' comes after it, so the newly loaded window is hidden along with the rest
                        ' before StartOver runs.
                        WeakReferenceMessenger.Default.Send(New LazyLoadWindowMessage With {.LazyLoadWindowType = LazyLoadWindowType.Deliveries})

                        MainWindowRef().HideCenterScreens()

                        ' Visibility is switched on only after StartOver completes.
                        Await DeliveriesRef().StartOver(True)

                        MainWindowRef().DeliveriesVisible = True

                    Else
                        MainWindowRef().DeliveriesVisible = False
                    End If

                Case PosExtensions.ButtonId.CustomerAccount
                    CustomerInfoRef().ResetFields()

                    ' The customer screen is reset and then given the Deliveries id as its order
                    ' type, with True as the second argument.
                    CustomerInfoRef().SetOrderTypeId(PosExtensions.ButtonId.Deliveries, True)

                    MainWindowRef().CustomerInfoVisible = True

                Case PosExtensions.ButtonId.GiftCard
                    If Not MainWindowRef().GiftCardsVisible Then
                        WeakReferenceMessenger.Default.Send(New LazyLoadWindowMessage With {.LazyLoadWindowType = LazyLoadWindowType.OrderDetail})

                        ' The gift card screen is toggled like Deliveries. Opening it sends the
                        ' OrderDetail lazy-load type and awaits StartOver before showing the
                        ' screen.
                        Await GiftCardsRef().StartOver()

                        MainWindowRef().GiftCardsVisible = True
                    Else
                        MainWindowRef().GiftCardsVisible = False
                    End If

                Case PosExtensions.ButtonId.NoSale
                    MainWindowRef().NoSaleVisible = True

                Case PosExtensions.ButtonId.Payout
                    ' The payout screen is restarted for the current user and their cash drawer
                    ' assignment before it is shown. This call is not awaited.
                    PayoutRef().StartOver(Me.CurrentUser.UserId, Me.CurrentUser.CashDrawerAssignment)

                    MainWindowRef().PayoutVisible = True

                Case PosExtensions.ButtonId.CreditCard
                    ' The credit card screen opens only for the three processing methods listed.
                    ' For any other ccMethod value, the press only hides the center screens.
                    If ccMethod() = tCCProcessingMethod.NCHWelsanexDevice Or ccMethod() = tCCProcessingMethod.NCHWelsanexXT Or ccMethod() = tCCProcessingMethod.NCHApp Then
                        MainWindowRef().CreditCardsVisible = True
                    End If

                Case PosExtensions.ButtonId.ManageTables
                    WeakReferenceMessenger.Default.Send(New LazyLoadWindowMessage With {.LazyLoadWindowType = LazyLoadWindowType.SeatingChart})

                    ' The room is loaded in ManageTables mode, and the seating chart is made
                    ' visible only after this await completes.
                    Await SeatingChartRef().SetPermissionAndLoadRoom(1, False, SeatingChartCallingFunction.ManageTables)

                    MainWindowRef().SeatingChartVisible = True

                Case PosExtensions.ButtonId.CallCenterMessages
                    ' This flag is set on the orders list rather than on the main window.
                    OrdersListRef().CallCenterMessagesVisible = True

                Case PosExtensions.ButtonId.UberEats
                    ' StartOver runs before the four filter flags are set, and all four are set
                    ' before GetOrders is awaited. The screen is shown only after GetOrders
                    ' returns.
                    WeakReferenceMessenger.Default.Send(New LazyLoadWindowMessage With {.LazyLoadWindowType = LazyLoadWindowType.UberEats})

                    UberEatsRef().StartOver()
                    UberEatsRef().StateFilterOffered = True
                    UberEatsRef().StateFilterAccepted = True
                    UberEatsRef().StatusFilterActive = True
                    UberEatsRef().StatusFilterScheduled = True

                    Await UberEatsRef().GetOrders()

                    MainWindowRef().UberEatsVisible = True

            End Select
        Catch ex As Exception
            ' A failure at any step is only logged, so screens made visible before the error stay
            ' visible.
            WriteErrorLog(ex)
        End Try
    End Function


End Class
