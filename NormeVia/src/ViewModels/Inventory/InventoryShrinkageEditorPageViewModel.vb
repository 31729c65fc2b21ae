' Backs an editor that records shrinkage for one inventory item. SetItem must run first so that
' SelectedItem and the reason list are filled. The constructor wires MainButtonCommand so that a
' "save" parameter runs Save. Save reads both properties, sends adjust, usage, received and audit
' records through HttpClient in order, then pops the page and reloads the shrinkage list view
' model. Each method catches its own exceptions and writes them to ErrorLog instead of rethrowing.
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Input
Imports SettingsHelpers

Namespace ViewModels.Inventory
    Partial Public Class InventoryShrinkageEditorPageViewModel
        Inherits BaseViewModel

#Region "Properties "
        Private _SelectedItem As InventoryQuantityOnHand

        Public Property SelectedItem As InventoryQuantityOnHand
            Get
                Return _SelectedItem
            End Get
            Set(value As InventoryQuantityOnHand)
                ' The shared Equals treats two Nothing values as equal, so clearing an already
                ' empty item raises no PropertyChanged.
                If Equals(_SelectedItem, value) Then Return
                _SelectedItem = value

                OnPropertyChanged(NameOf(SelectedItem))

            End Set
        End Property

        Private _MainButtonCommand As System.Windows.Input.ICommand

        Public Property MainButtonCommand As System.Windows.Input.ICommand
            Get
                Return _MainButtonCommand
            End Get
            Set(value As System.Windows.Input.ICommand)
                If Equals(_MainButtonCommand, value) Then Return
                _MainButtonCommand = value

                OnPropertyChanged(NameOf(MainButtonCommand))

            End Set
        End Property


        Private _InventoryAdjustReasons As System.Collections.ObjectModel.ObservableCollection(Of InventoryAdjustReason)

        Public Property InventoryAdjustReasons As System.Collections.ObjectModel.ObservableCollection(Of InventoryAdjustReason)
            Get
                Return _InventoryAdjustReasons
            End Get
            Set(value As System.Collections.ObjectModel.ObservableCollection(Of InventoryAdjustReason))
                If Equals(_InventoryAdjustReasons, value) Then Return
                _InventoryAdjustReasons = value

                OnPropertyChanged(NameOf(InventoryAdjustReasons))

            End Set
        End Property

#End Region

        Public Sub SetItem(item As InventoryQuantityOnHand, reasons As List(Of InventoryAdjustReason))
            Try
                SelectedItem = item
                ' The list is copied into a new collection. If reasons is Nothing, the constructor
                ' throws and the error is only logged, leaving SelectedItem already set and the
                ' old reasons in place.
                InventoryAdjustReasons = New System.Collections.ObjectModel.ObservableCollection(Of InventoryAdjustReason)(reasons)

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        Private Async Function MainButtonClicked(id As String) As Task

            Try

                ' Only "save" does anything; any other id, Nothing included, falls through
                ' silently.
                Select Case id
                    Case "save"
                        Await Save()

                End Select

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

        ''' <summary>
        ''' Records the quantity lost (shrinkage) with its reason: an adjust log entry, the usage of
        ''' that quantity at the average cost, the remaining quantity received again less that quantity,
        ''' and an audit log line for each; then closes the editor and reloads the shrinkage list. Reset
        ''' to zero takes all that remains.
        ''' </summary>
        Private Async Function Save() As Task
            Try
                If SelectedItem Is Nothing Then Return
                ' With ResetToZero set and 8 remaining, quantity is 8; otherwise the entered
                ' physical count is used as the loss.
                Dim quantity As Double = If(SelectedItem.ResetToZero, SelectedItem.QuantityRemaining, SelectedItem.PhysicalCountUnit)
                ' A zero or negative loss sends nothing and keeps the editor open.
                If quantity <= 0 Then Return
                ' For example, a value of 20 over 8 remaining gives 2.5 per unit. With nothing
                ' remaining the cost is 0, which avoids dividing by zero.
                Dim averageCost As Double = If(SelectedItem.QuantityRemaining > 0, SelectedItem.QuantityRemainingValue / SelectedItem.QuantityRemaining, 0)
                Dim reason = InventoryAdjustReasons?.FirstOrDefault(Function(x) x.InventoryAdjustReasonId = SelectedItem.InventoryAdjustReasonId)
                ' The generic text is used when no reason is chosen (id 0) or the id is not in the
                ' loaded list.
                Dim reasonText As String = If(reason Is Nothing OrElse SelectedItem.InventoryAdjustReasonId = 0, "SHRINKAGE", reason.InventoryAdjustReason1)
                ' The log stores the loss as a negative quantity with a positive cost: 3 units at
                ' 2.5 give Quantity -3 and Cost 7.5.
                Dim entry As New InventoryAdjustLogInfo With {.InventoryItemId = SelectedItem.InventoryId, .Quantity = -quantity, .Cost = quantity * averageCost,
                                                              .InventoryAdjustReasonId = SelectedItem.InventoryAdjustReasonId, .UserId = CurrentUser.UserId, .TimeStamp = Date.Now}
                Await HttpClient.SaveInventoryAdjustLogInfo(entry)
                Await HttpClient.SaveInventoryAuditLogInfo(PosExtensions.InventoryModule.InventoryHelpers.FormatAuditLogInfo(SelectedItem.InventoryId, -quantity, "InventoryAdjustLog", "AndroidApp", "SaveInventoryShrinkage", CurrentUser.UserId, reasonText))
                ' Usage takes the same loss as a positive quantity at the same cost as the adjust
                ' entry.
                Await HttpClient.AddInventoryUsageEntry(0, SelectedItem.InventoryId, quantity, quantity * averageCost, CurrentUser.UserId)
                Await HttpClient.SaveInventoryAuditLogInfo(PosExtensions.InventoryModule.InventoryHelpers.FormatAuditLogInfo(SelectedItem.InventoryId, quantity, "InventoryUsage", "AndroidApp", "SaveInventoryShrinkage", CurrentUser.UserId, reasonText))
                ' As the count does for an under count: what remains is received again at the average cost.
                Await HttpClient.InventoryReceivedClearQuantityRemaining(SelectedItem.InventoryId)
                ' Continuing the example, 8 - 3 = 5 units are received again at 2.5. A reset gives
                ' 8 - 8 = 0.
                Await HttpClient.AddInventoryReceivedEntry(SelectedItem.InventoryId, 0, SelectedItem.QuantityRemaining - quantity, averageCost, CurrentUser.UserId, 0, reasonText)
                Await HttpClient.SaveInventoryAuditLogInfo(PosExtensions.InventoryModule.InventoryHelpers.FormatAuditLogInfo(SelectedItem.InventoryId, SelectedItem.QuantityRemaining - quantity, "InventoryReceived", "AndroidApp", "SaveInventoryShrinkage", CurrentUser.UserId, reasonText))
                ' The editor is popped before the list reloads, so the reload runs behind the
                ' returning page.
                CommunityToolkit.Mvvm.Messaging.IMessengerExtensions.Send(CommunityToolkit.Mvvm.Messaging.WeakReferenceMessenger.Default, New LormeTia.StandardMessages.XamarinPopAsyncMessage)
                ' GetRequiredService throws if the list view model is not registered; that error
                ' lands in the catch below.
                Await CommunityToolkit.Mvvm.DependencyInjection.Ioc.Default.GetRequiredService(Of InventoryShrinkagePageViewModel).InitialSetup()
            Catch ex As Exception
                ' Calls run one after another, so a failure stops the later ones, and records
                ' already sent are not undone here.
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function


        Public Sub New()
            Try

                ' The handler is an Async Sub, so nothing awaits it; MainButtonClicked's own catch
                ' is what keeps its errors from escaping.
                MainButtonCommand = New RelayCommand(Of String)(Async Sub(x)
                                                                    Await MainButtonClicked(x)
                                                                End Sub)

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

    End Class
End Namespace
