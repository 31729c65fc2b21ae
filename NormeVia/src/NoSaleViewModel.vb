' Backs the no-sale overlay: it lists the no-sale reasons and, when one is picked, records the
' no-sale, opens the cash drawer, logs the action and shows a notice. As in the other view models,
' the constructor registers for the setup message, wires the button command and runs InitialSetup
' once, which copies the reasons from Dataservice. NoSaleButtonClicked runs its awaited steps in a
' fixed order. A button id of 0 only closes the overlay. An exception at any step skips every
' later step.
Imports System.Collections.ObjectModel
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

Public Class NoSaleViewModel
    Inherits BaseViewModel

#Region "Properties"
    ''' <summary>
    ''' A fresh collection is built from Dataservice on each setup and replaces the old one whole,
    ''' so the setter notifies the binding.
    ''' </summary>
    Private _NoSaleReasons As ObservableCollection(Of NoSaleReason)
    Private _NoSaleButtonClickedCommand As ICommand

    Public Property NoSaleReasons As ObservableCollection(Of NoSaleReason)
        Get
            Return _NoSaleReasons
        End Get
        Set(value As ObservableCollection(Of NoSaleReason))
            If Object.Equals(_NoSaleReasons, value) Then Return
            _NoSaleReasons = value
            OnPropertyChanged(NameOf(NoSaleReasons))
        End Set
    End Property

    Public Property NoSaleButtonClickedCommand As ICommand
        Get
            Return _NoSaleButtonClickedCommand
        End Get
        Set(value As ICommand)
            If Object.Equals(_NoSaleButtonClickedCommand, value) Then Return
            _NoSaleButtonClickedCommand = value
            OnPropertyChanged(NameOf(NoSaleButtonClickedCommand))
        End Set
    End Property
#End Region
    Public Sub New()
        Try
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Sub(r, x) InitialSetup())
            ' The command passes its parameter to the method as the button id and does not await
            ' the returned task, so errors are handled only by the method's own catch.
            NoSaleButtonClickedCommand = New RelayCommand(Of Object)(AddressOf NoSaleButtonClicked)
            InitialSetup()

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Public Sub InitialSetup()
        Try
            ' Copies the reasons into a new collection, so later changes to it do not touch
            ' Dataservice.NoSaleReasons.
            NoSaleReasons = New ObservableCollection(Of NoSaleReason)(Dataservice.NoSaleReasons)
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The log entry is saved before the drawer opens, so the drawer opens only once the save
    ''' succeeds; the entry records the reason id together with the user, the drawer, the station
    ''' and the current time.
    ''' </summary>
    Private Async Function NoSaleButtonClicked(buttonId As Integer) As Task
        Try
            ' An id of 0 acts as cancel: the overlay closes and nothing is saved, opened or
            ' logged.
            If buttonId = 0 Then
                ServiceReferences.MainWindowRef.NoSaleVisible = False
                Exit Function
            End If

            'Save the no sale transaction
            Await Dataservice.HttpClient.SaveNoSaleLogEntry(New NoSaleLog With {
                                                            .CashDrawerId = CurrentUser.CashDrawerAssignment,
                                                            .NoSaleReasonId = buttonId,
                                                            .PosStationId = MiscUtilities.GetPosStationId,
                                                            .UserId = CurrentUser.UserId,
                                                            .TimeDateStamp = Now})

            'Open the cash drawer
            Await OpenCashDrawer()

            'Log the user action
            Await Dataservice.HttpClient.LogUserAction(CurrentUser.UserId, Nothing, eUserAction.NoSale, MiscUtilities.GetPosStationId)

            ' Both texts are requested for English and then shown on the pole display as its two
            ' lines.
            Dim APINoSale = Await Dataservice.GetLocalTranslation("NO SALE", eLanguages.English)
            Dim APIOpenCashDrawer = Await Dataservice.GetLocalTranslation("DRAWER OPEN", eLanguages.English)

            PoleDisplayOutput(APINoSale, APIOpenCashDrawer, False)

            'Hide the no sale overlay
            ServiceReferences.MainWindowRef.NoSaleVisible = False

            'Send a notification message
            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Title = "Cash Drawer", .Message = "The cash drawer is open", .MessageType = NotificationMessageType.Standard})

        Catch ex As Exception
            ' After a failure the overlay stays open and no notice is sent; for example, if the
            ' save fails the drawer does not open.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
