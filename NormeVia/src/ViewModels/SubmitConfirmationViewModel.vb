' Drives a confirmation prompt shown before order-entry submits, splits, combines and settle
' payments. A caller first runs StartOver with a SubmitConfirmationCaller, which stores it in
' Caller and builds Header from TT_ strings. MainButtonCommand, bound to the prompt's button,
' passes a string id to MainButtonClicked. When that id is "submit", MainButtonClicked uses the
' stored Caller to pick the matching action on the OrderEntryViewModel or SettleScreenViewModel
' resolved from Ioc.Default. It then hides the prompt through MainWindowViewModel. Exceptions in
' every member are logged through ErrorLog and not rethrown.
Imports System.Windows.Input
Imports NormeVia.ViewModels.OrderEntry
Imports NormeVia.ViewModels.Settle
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers

Namespace ViewModels
    Public Class SubmitConfirmationViewModel
        Inherits BaseViewModel

#Region "Constructors"

        ''' <summary>
        ''' Subtext is set once here and never changed by StartOver, so only Header varies between
        ''' callers. The command's String parameter becomes the id that MainButtonClicked tests.
        ''' </summary>
        Public Sub New()
            Try
                Me.Subtext = TT_CLICKSUBMITTOCONTINUEORCANCELTORETURN
                Me.MainButtonCommand = New RelayCommand(Of String)(AddressOf MainButtonClicked)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

#End Region

#Region "Properties"

        Public Property Caller As SubmitConfirmationCaller
            Set(value As SubmitConfirmationCaller)
                ' Assigning the current enum value returns early, so no change notification is
                ' raised.
                If _Caller = value Then Return
                _Caller = value
                OnPropertyChanged(NameOf(Me.Caller))
            End Set
            Get
                Return _Caller
            End Get
        End Property
        Private _Caller As SubmitConfirmationCaller

        Public Property Header As String
            Set(value As String)
                ' The shared String.Equals also treats two Nothing values as equal, so clearing an
                ' already empty header raises no notification.
                If String.Equals(_Header, value) Then Return
                _Header = value
                OnPropertyChanged(NameOf(Me.Header))
            End Set
            Get
                Return _Header
            End Get
        End Property
        Private _Header As String

        Public Property Subtext As String
            Set(value As String)
                If String.Equals(_Subtext, value) Then Return
                _Subtext = value
                OnPropertyChanged(NameOf(Me.Subtext))
            End Set
            Get
                Return _Subtext
            End Get
        End Property
        Private _Subtext As String

        Public Property MainButtonCommand As ICommand
            Set(value As ICommand)
                ' Reassigning the same command object is ignored, so bindings are not told to
                ' re-read it.
                If Object.Equals(_MainButtonCommand, value) Then Return
                _MainButtonCommand = value
                OnPropertyChanged(NameOf(Me.MainButtonCommand))
            End Set
            Get
                Return _MainButtonCommand
            End Get
        End Property
        Private _MainButtonCommand As ICommand

#End Region

        ''' <summary>
        ''' Must run before the button is pressed, because MainButtonClicked dispatches on the
        ''' Caller stored here. If newCaller matches none of the cases, Header keeps the text from
        ''' the previous call. Example: OrderEntrySubmitCash gives TT_SUBMIT, " - ", TT_CASH, a
        ''' space, then TT_CONFIRM.
        ''' </summary>
        Public Sub StartOver(ByVal newCaller As SubmitConfirmationCaller)
            Try
                Me.Caller = newCaller

                ' Order-entry payment variants join their parts with " - ", while settle variants
                ' join them with plain spaces.
                Select Case newCaller
                    Case SubmitConfirmationCaller.Combine
                        Me.Header = TT_COMBINE & " " & TT_CONFIRM
                    Case SubmitConfirmationCaller.OrderEntrySubmit
                        Me.Header = TT_SUBMIT & " " & TT_CONFIRM
                    Case SubmitConfirmationCaller.OrderEntrySubmitBank
                        Me.Header = TT_SUBMIT & " - " & TT_SERVERBANK & " " & TT_CONFIRM
                    Case SubmitConfirmationCaller.OrderEntrySubmitCash
                        Me.Header = TT_SUBMIT & " - " & TT_CASH & " " & TT_CONFIRM
                    Case SubmitConfirmationCaller.OrderEntrySubmitCredit
                        Me.Header = TT_SUBMIT & " - " & TT_CREDIT & " " & TT_CONFIRM
                    Case SubmitConfirmationCaller.OrderEntrySubmitSettle
                        Me.Header = TT_SUBMIT & " - " & TT_SETTLE & " " & TT_CONFIRM
                    Case SubmitConfirmationCaller.SplitByGuest
                        Me.Header = TT_SPLITBYGUEST & " " & TT_CONFIRM
                    Case SubmitConfirmationCaller.SplitByItem
                        Me.Header = TT_SPLITBYITEM & " " & TT_CONFIRM
                    Case SubmitConfirmationCaller.SplitEven
                        Me.Header = TT_SPLITEVEN & " " & TT_CONFIRM
                    Case SubmitConfirmationCaller.SettleCash
                        Me.Header = TT_SETTLE & " " & TT_CASH & " " & TT_CONFIRM
                    Case SubmitConfirmationCaller.SettleCustomerAccount
                        Me.Header = TT_SETTLE & " " & TT_CUSTOMERACCOUNT & " " & TT_CONFIRM
                    Case SubmitConfirmationCaller.SettleCustomPayment
                        Me.Header = TT_SETTLE & " " & TT_CUSTOMPAYMENT & " " & TT_CONFIRM
                    Case SubmitConfirmationCaller.SettleManualCredit
                        Me.Header = TT_SETTLE & " " & TT_MANUALCARDENTRY & " " & TT_CONFIRM
                End Select
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Any id other than "submit", such as one from a cancel button, skips the dispatch and
        ''' only closes the prompt.
        ''' </summary>
        Private Sub MainButtonClicked(ByVal id As String)
            Try
                If id = "submit" Then
                    ' Combine and SplitByItem have no branch here, so for them submit only hides
                    ' the prompt.
                    Select Case Me.Caller
                        Case SubmitConfirmationCaller.OrderEntrySubmit
                            ' Order-entry cases reuse GuestCheckButtonClicked with a distinct
                            ' confirmation token per caller. GetRequiredService throws if the view
                            ' model is not registered, and that exception falls to the Catch
                            ' below.
                            Ioc.Default.GetRequiredService(Of OrderEntryViewModel).GuestCheckButtonClicked("SUBMITCONFIRM")
                        Case SubmitConfirmationCaller.OrderEntrySubmitBank
                            Ioc.Default.GetRequiredService(Of OrderEntryViewModel).GuestCheckButtonClicked("SERVERBANKCONFIRM")
                        Case SubmitConfirmationCaller.OrderEntrySubmitCash
                            Ioc.Default.GetRequiredService(Of OrderEntryViewModel).GuestCheckButtonClicked("CASHCONFIRM")
                        Case SubmitConfirmationCaller.OrderEntrySubmitCredit
                            Ioc.Default.GetRequiredService(Of OrderEntryViewModel).GuestCheckButtonClicked("CREDITCONFIRM")
                        Case SubmitConfirmationCaller.OrderEntrySubmitSettle
                            Ioc.Default.GetRequiredService(Of OrderEntryViewModel).GuestCheckButtonClicked("SETTLECONFIRM")
                        Case SubmitConfirmationCaller.SplitByGuest
                            ' SplitByGuest is the only order-entry case that calls a dedicated
                            ' method instead of passing a token.
                            Ioc.Default.GetRequiredService(Of OrderEntryViewModel).SplitByGuest()
                        Case SubmitConfirmationCaller.SplitEven
                            Ioc.Default.GetRequiredService(Of OrderEntryViewModel).GuestCheckButtonClicked("SPLITEVENSUBMITCONFIRM")
                        Case SubmitConfirmationCaller.SettleCash
                            ' Each settle case passes True as its final argument when confirmation
                            ' is accepted.
                            Ioc.Default.GetRequiredService(Of SettleScreenViewModel).AmountTenderedTransactionProcess(False, True)
                        Case SubmitConfirmationCaller.SettleCustomerAccount
                            Ioc.Default.GetRequiredService(Of SettleScreenViewModel).CustomerAccountTransactionNumberPadButtonClicked(100, True)
                        Case SubmitConfirmationCaller.SettleCustomPayment
                            Ioc.Default.GetRequiredService(Of SettleScreenViewModel).CustomPaymentTransactionProcess(True)
                        Case SubmitConfirmationCaller.SettleManualCredit
                            Ioc.Default.GetRequiredService(Of SettleScreenViewModel).ManualCreditTransactionProcess(True)
                    End Select
                End If

                ' Runs for every id, but if the dispatched call throws, this line is skipped and
                ' the prompt stays visible.
                Ioc.Default.GetRequiredService(Of MainWindowViewModel).SubmitConfirmationVisible = False
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

    End Class
End Namespace
