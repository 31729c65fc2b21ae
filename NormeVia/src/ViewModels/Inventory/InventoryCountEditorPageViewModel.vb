' Edits one inventory item's physical count in a modal page and posts the resulting stock
' corrections to the server. A caller fills the page through SetItem with the item and the adjust
' reasons, and the page's main button runs a relay command that routes the "save" id to SaveCount.
' SaveCount folds the unit, pack and case counts into one unit total and compares it with the
' recorded remaining quantity. For an under count, an over count or a reset to zero, it sends
' adjust log, usage and received calls in a fixed order, each followed by an audit log entry. On
' success it stamps the count time, reloads and refilters the count list view model, closes the
' modal and shows a snackbar; on any exception it logs it and shows a red snackbar instead.
Imports System.Collections.ObjectModel
Imports System.Threading.Tasks
Imports System.Windows.Input
Imports NormeVia.ViewModels.Base
Imports LormeTia
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports HttpClientAPI
Imports PosExtensions.InventoryModule
Imports SettingsHelpers

Namespace ViewModels.Inventory
''' <summary>
''' View model for the count editor modal; it holds one item and the reason list between SetItem and
''' the save.
''' </summary>
Public Class InventoryCountEditorPageViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Item being counted; SaveCount reads its unit, pack and case counts and writes the combined
    ''' PhysicalCount back onto this same instance. The setter skips notification when Object.Equals
    ''' reports the same value.
    ''' </summary>
    Public Property SelectedItem As InventoryQuantityOnHand
        Get
            Return _SelectedItem
        End Get
        Set(ByVal value As InventoryQuantityOnHand)
            If Object.Equals(_SelectedItem, value) Then
                Return
            End If
            _SelectedItem = value
            OnPropertyChanged(NameOf(SelectedItem))
        End Set
    End Property

    Private _SelectedItem As InventoryQuantityOnHand

#Region "Commands"
    ''' <summary>
    ''' Bound to the page's button; the command parameter string picks the action in
    ''' MainButtonClicked.
    ''' </summary>
    Public Property MainButtonCommand As ICommand
        Get
            Return _MainButtonCommand
        End Get
        Set(ByVal value As ICommand)
            If Object.Equals(_MainButtonCommand, value) Then
                Return
            End If
            _MainButtonCommand = value
            OnPropertyChanged(NameOf(MainButtonCommand))
        End Set
    End Property

    Private _MainButtonCommand As ICommand
#End Region

    ''' <summary>
    ''' Reasons offered for the adjustment; SaveCount looks up the chosen reason's name here to
    ''' label new received entries.
    ''' </summary>
    Public Property InventoryAdjustReasons As ObservableCollection(Of InventoryAdjustReason)
        Get
            Return _InventoryAdjustReasons
        End Get
        Set(ByVal value As ObservableCollection(Of InventoryAdjustReason))
            If Object.Equals(_InventoryAdjustReasons, value) Then
                Return
            End If
            _InventoryAdjustReasons = value
            OnPropertyChanged(NameOf(InventoryAdjustReasons))
        End Set
    End Property

    Private _InventoryAdjustReasons As ObservableCollection(Of InventoryAdjustReason)

    ''' <summary>
    ''' Must run before a save, because SaveCount reads SelectedItem and InventoryAdjustReasons
    ''' without checks. A Nothing reasons list makes the ObservableCollection constructor throw,
    ''' which is logged, leaving SelectedItem set and the old reasons in place.
    ''' </summary>
    Public Sub SetItem(ByVal item As InventoryQuantityOnHand, ByVal reasons As List(Of InventoryAdjustReason))
        Try
            SelectedItem = item
            InventoryAdjustReasons = New ObservableCollection(Of InventoryAdjustReason)(reasons)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the "save" id does anything; any other id falls through the Select Case and returns
    ''' without effect.
    ''' </summary>
    Private Async Function MainButtonClicked(ByVal id As String) As Task
        Try
            Select Case id
                Case "save"
                    Await SaveCount()
            End Select

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    Private Async Function SaveCount() As Task
        Try
            Dim adjustCost As Double = 0
            Dim adjustCostPrice As Double = 0
            ' The three counts are in their own units (single items, packs and cases) and are
            ' converted to single units below.
            Dim physUnit As Double = SelectedItem.PhysicalCountUnit
            Dim physPack As Double = SelectedItem.PhysicalCountPack
            Dim physCase As Double = SelectedItem.PhysicalCountCase
            Dim userId = Ioc.Default.GetRequiredService(Of IRepository).CurrentUser.UserId
            ' A zero or negative pack size falls back to 1, so an item without packing data counts
            ' each pack as one unit.
            Dim itemsPerPack As Integer = If(SelectedItem.ItemsPerPack > 0, SelectedItem.ItemsPerPack, 1)
            ' Same fallback for cases. Example: 3 units, 2 packs and 1 case with 6 per pack and 4
            ' packs per case give 3 + 2*6 + 1*6*4 = 39 units.
            Dim packsPerCase As Integer = If(SelectedItem.PacksPerCase > 0, SelectedItem.PacksPerCase, 1)
            'Set physical count
            SelectedItem.PhysicalCount = physUnit + (physPack * itemsPerPack) + (physCase * itemsPerPack * packsPerCase)

            'Check that atleast one value is > 0
            If (SelectedItem.PhysicalCount > 0 Or SelectedItem.ResetToZero = True) = True Then
                ' With ResetToZero the adjustment is the negated remaining quantity, so 10
                ' remaining gives -10; otherwise it is 0 and unused. Reaching here needs a count
                ' above zero or ResetToZero; a zero total without it goes to the "Nothing to save"
                ' snackbar.
                Dim resetToZeroadjustment As Double = If(SelectedItem.ResetToZero = True, SelectedItem.QuantityRemaining * -1, 0)
                If SelectedItem.ResetToZero = False Then
                    ' Under count: stock on record exceeds what was counted, so the difference is
                    ' written off as usage and the stock is rebuilt at the counted level.
                    If SelectedItem.QuantityRemaining > SelectedItem.PhysicalCount Then
                        'Under count
                        If SelectedItem.QuantityRemainingValue > 0 AndAlso SelectedItem.QuantityRemaining > 0 Then
                            'Cost of the missing quantity at the average cost
                            adjustCost = (SelectedItem.QuantityRemaining - SelectedItem.PhysicalCount) * (SelectedItem.QuantityRemainingValue / SelectedItem.QuantityRemaining)
                            ' Unit cost is the average of the remaining value. Example: 10
                            ' remaining worth 50 and a count of 7 give a unit cost of 5 and
                            ' adjustCost of 3*5 = 15.
                            adjustCostPrice = SelectedItem.QuantityRemainingValue / SelectedItem.QuantityRemaining
                        Else
                            adjustCost = 0
                            ' Without a positive remaining value and quantity no average exists,
                            ' so the loss and the new stock are costed at zero.
                            adjustCostPrice = 0
                        End If
                        ' The text is reused in every audit entry of this branch so the entries
                        ' can be matched to one count.
                        Dim reasonText As String = If(SelectedItem.PhysicalCount > 0, "Physical count: " & SelectedItem.PhysicalCount, "Reset to zero")

                        'First record an adjust log entry
                        Dim entry As InventoryAdjustLogInfo = New InventoryAdjustLogInfo()

                        entry.InventoryItemId = SelectedItem.InventoryId
                        ' Negative here, e.g. 7 - 10 = -3, recording the shortfall as a quantity
                        ' taken away.
                        entry.Quantity = SelectedItem.PhysicalCount - SelectedItem.QuantityRemaining
                        entry.Cost = adjustCost
                        entry.InventoryAdjustReasonId = SelectedItem.InventoryAdjustReasonId
                        entry.UserId = userId
                        entry.TimeStamp = Date.Now
                        ' Each server write is followed by its own audit entry, and the awaits
                        ' keep them in this order; an exception stops the chain and later writes
                        ' are not sent.
                        Await HttpClient.SaveInventoryAdjustLogInfo(entry)
                        'Now add a usage entry and an inventory received entry
                        'Audit Log entry
                        Dim auditEntry = InventoryHelpers.FormatAuditLogInfo(SelectedItem.InventoryId, SelectedItem.PhysicalCount - SelectedItem.QuantityRemaining, "InventoryAdjustLog", "AndroidApp", "SaveInventoryCount", CurrentUser.UserId, reasonText)
                        ' The audit quantity matches the adjust log's signed difference, -3 in the
                        ' example.
                        Await HttpClient.SaveInventoryAuditLogInfo(auditEntry)
                        'Add the inventory usage entry
                        Await HttpClient.AddInventoryUsageEntry(0, SelectedItem.InventoryId, SelectedItem.QuantityRemaining - SelectedItem.PhysicalCount, adjustCost, userId)
                        'Audit Log entry
                        auditEntry = InventoryHelpers.FormatAuditLogInfo(SelectedItem.InventoryId, SelectedItem.QuantityRemaining - SelectedItem.PhysicalCount, "InventoryUsage", "AndroidApp", "SaveInventoryCount", CurrentUser.UserId, reasonText)
                        ' The usage entry above takes the positive shortfall, 3 in the example,
                        ' costed at adjustCost.
                        Await HttpClient.SaveInventoryAuditLogInfo(auditEntry)
                        'Mark the inventory as counted this way.
                        Await HttpClient.InventoryReceivedClearQuantityRemaining(SelectedItem.InventoryId)
                        'Audit Log entry
                        auditEntry = InventoryHelpers.FormatAuditLogInfo(SelectedItem.InventoryId, 0, "InventoryReceived", "AndroidApp", "SaveInventoryCount", CurrentUser.UserId, reasonText & ". Reset remaining quantity to zero.")
                        ' Existing received stock is cleared before the new received entry, so the
                        ' item's stock afterwards is the new entry alone.
                        Await HttpClient.SaveInventoryAuditLogInfo(auditEntry)
                        'Add a new inventory received entry if necessary
                        Dim receivedReasonText As String = If(SelectedItem.InventoryAdjustReasonId > 0, InventoryAdjustReasons.Where(Function(x) x.InventoryAdjustReasonId = SelectedItem.InventoryAdjustReasonId).FirstOrDefault.InventoryAdjustReason1, "ADJUST")
                        ' Passes the counted quantity and the average unit cost, 7 units at 5 in
                        ' the example.
                        Await HttpClient.AddInventoryReceivedEntry(SelectedItem.InventoryId, 0, SelectedItem.PhysicalCount, adjustCostPrice, userId, 0, receivedReasonText)
                        'Audit Log entry
                        auditEntry = InventoryHelpers.FormatAuditLogInfo(SelectedItem.InventoryId, SelectedItem.PhysicalCount, "InventoryReceived", "AndroidApp", "SaveInventoryCount", CurrentUser.UserId, reasonText)
                        ' Last audit entry of the under count branch; no adjust log or usage is
                        ' written for an equal count, which skips both branches.
                        Await HttpClient.SaveInventoryAuditLogInfo(auditEntry)
                    ElseIf SelectedItem.QuantityRemaining < SelectedItem.PhysicalCount Then
                        'Check for an over count
                        Dim message As String = "Physical count: " & SelectedItem.PhysicalCount & " is greater than quantity remaining: " & SelectedItem.QuantityRemaining
                        ' Over count: the extra units are received rather than used, so no adjust
                        ' log or usage entry is made. Example: 4 remaining worth 20 and a count of
                        ' 6 give a unit cost of 5 for the overage of 2; with no remaining value
                        ' the cost stays 0.
                        If SelectedItem.QuantityRemainingValue > 0 AndAlso SelectedItem.QuantityRemaining > 0 Then
                            'We have a DOUBLE cost, so calculate the average cost for what we have
                            adjustCostPrice = SelectedItem.QuantityRemainingValue / SelectedItem.QuantityRemaining
                        End If
                        'Mark the inventory as counted this way.
                        Await HttpClient.InventoryReceivedClearQuantityRemaining(SelectedItem.InventoryId)
                        'Audit Log entry
                        Dim auditEntry = InventoryHelpers.FormatAuditLogInfo(SelectedItem.InventoryId, 0, "InventoryReceived", "AndroidApp", "SaveInventoryCount", CurrentUser.UserId, message & ". Reset remaining quantity to zero.")
                        ' Clearing and its audit entry come before the new received entry,
                        ' matching the under count order.
                        Await HttpClient.SaveInventoryAuditLogInfo(auditEntry)
                        'Now add a new inventory received entry fro the overage
                        Dim receivedReasonText As String = If(SelectedItem.InventoryAdjustReasonId > 0, InventoryAdjustReasons.Where(Function(x) x.InventoryAdjustReasonId = SelectedItem.InventoryAdjustReasonId).FirstOrDefault.InventoryAdjustReason1, "OVERAGE")
                        ' Passes the overage, 2 in the example, together with the full count of 6
                        ' and the unit cost.
                        Await HttpClient.AddInventoryReceivedEntry(SelectedItem.InventoryId, SelectedItem.PhysicalCount - SelectedItem.QuantityRemaining, SelectedItem.PhysicalCount, adjustCostPrice, userId, 0, receivedReasonText)
                        'Audit Log entry
                        auditEntry = InventoryHelpers.FormatAuditLogInfo(SelectedItem.InventoryId, SelectedItem.PhysicalCount - SelectedItem.QuantityRemaining, "InventoryReceived", "AndroidApp", "SaveInventoryCount", CurrentUser.UserId, message & ". Save inventory received entry for overage.")
                        ' Audit quantity is the overage, not the full count.
                        Await HttpClient.SaveInventoryAuditLogInfo(auditEntry)
                    End If
                Else
                    'Reset the item to zero adjustment
                    If resetToZeroadjustment < 0 Then
                        'Add to our inventory
                        adjustCost = SelectedItem.QuantityRemainingValue
                        ' Reset with stock on hand: the whole remaining value is written off.
                        ' Example: 8 remaining worth 40 give an adjustment of -8, adjustCost 40
                        ' and a unit cost of 40 / 8 = 5.
                        adjustCostPrice = SelectedItem.QuantityRemainingValue / (resetToZeroadjustment * -1)
                        'First record an adjust log entry
                        Dim entry As InventoryAdjustLogInfo = New InventoryAdjustLogInfo()
                        entry.InventoryItemId = SelectedItem.InventoryId
                        ' Signed adjustment, -8 in the example, mirroring the under count's
                        ' negative adjust log quantity.
                        entry.Quantity = resetToZeroadjustment
                        entry.Cost = adjustCost
                        entry.InventoryAdjustReasonId = SelectedItem.InventoryAdjustReasonId
                        entry.UserId = userId
                        entry.TimeStamp = Date.Now

                        Dim reason As String = "Reset to zero. Quantity adjustment: " & resetToZeroadjustment

                        ' From here the order matches the under count: adjust log, usage, clear,
                        ' received, each followed by an audit entry.
                        Await HttpClient.SaveInventoryAdjustLogInfo(entry)
                        'Audit Log entry
                        Dim auditEntry = InventoryHelpers.FormatAuditLogInfo(SelectedItem.InventoryId, resetToZeroadjustment, "InventoryAdjustLog", "AndroidApp", "SaveInventoryCount", CurrentUser.UserId, reason)
                        Await HttpClient.SaveInventoryAuditLogInfo(auditEntry)
                        'Now add a usage entry and an inventory received entry
                        'First Inventory Usage
                        Await HttpClient.AddInventoryUsageEntry(0, SelectedItem.InventoryId, resetToZeroadjustment * -1, adjustCost, userId)
                        'Audit Log entry
                        auditEntry = InventoryHelpers.FormatAuditLogInfo(SelectedItem.InventoryId, resetToZeroadjustment * -1, "InventoryUsage", "AndroidApp", "SaveInventoryCount", CurrentUser.UserId, reason)
                        Await HttpClient.SaveInventoryAuditLogInfo(auditEntry)
                        'Mark the inventory as counted this way.
                        Await HttpClient.InventoryReceivedClearQuantityRemaining(SelectedItem.InventoryId)
                        'Audit Log entry
                        auditEntry = InventoryHelpers.FormatAuditLogInfo(SelectedItem.InventoryId, 0, "InventoryReceived", "AndroidApp", "SaveInventoryCount", CurrentUser.UserId, reason & ". Reset remaining quantity to zero.")
                        Await HttpClient.SaveInventoryAuditLogInfo(auditEntry)
                        'Now add an inventory received entry for the reset to zero
                        Dim receivedReasonText As String = If(SelectedItem.InventoryAdjustReasonId > 0, InventoryAdjustReasons.Where(Function(x) x.InventoryAdjustReasonId = SelectedItem.InventoryAdjustReasonId).FirstOrDefault.InventoryAdjustReason1, "ADJUST")
                        ' Received entry quantity is the positive adjustment with 0 as the counted
                        ' quantity, the same argument slot that takes the count in the under count
                        ' branch.
                        Await HttpClient.AddInventoryReceivedEntry(SelectedItem.InventoryId, resetToZeroadjustment * -1, 0, adjustCostPrice, userId, 0, receivedReasonText)
                        'Audit Log entry
                        auditEntry = InventoryHelpers.FormatAuditLogInfo(SelectedItem.InventoryId, resetToZeroadjustment * -1, "InventoryReceived", "AndroidApp", "SaveInventoryCount", CurrentUser.UserId, reason & ". Save inventory received entry for reset to zero adjustment.")
                        Await HttpClient.SaveInventoryAuditLogInfo(auditEntry)
                    Else
                        'Reset to zero when nothing is in inventory
                        adjustCostPrice = If(resetToZeroadjustment <> 0, SelectedItem.QuantityRemainingValue / resetToZeroadjustment, 0)
                        ' Reset when remaining is zero or negative. Example: -3 remaining gives an
                        ' adjustment of 3 and a unit cost of value / 3; zero remaining gives a
                        ' cost of 0. No adjust log or usage is written here.
                        Dim reason As String = "Reset to zero. Quantity adjustment: " & resetToZeroadjustment

                        'Mark the inventory as counted this way.
                        Await HttpClient.InventoryReceivedClearQuantityRemaining(SelectedItem.InventoryId)
                        'Audit Log entry
                        Dim auditEntry = InventoryHelpers.FormatAuditLogInfo(SelectedItem.InventoryId, 0, "InventoryReceived", "AndroidApp", "SaveInventoryCount", CurrentUser.UserId, reason & ". Reset remaining quantity to zero.")
                        Await HttpClient.SaveInventoryAuditLogInfo(auditEntry)
                        'Now add a new inventory received entry fro the overage
                        Dim receivedReasonText As String = If(SelectedItem.InventoryAdjustReasonId > 0, InventoryAdjustReasons.Where(Function(x) x.InventoryAdjustReasonId = SelectedItem.InventoryAdjustReasonId).FirstOrDefault.InventoryAdjustReason1, "OVERAGE")
                        ' Passes the adjustment as is, 3 in the example, labelled "OVERAGE" unless
                        ' a reason was chosen.
                        Await HttpClient.AddInventoryReceivedEntry(SelectedItem.InventoryId, resetToZeroadjustment, 0, adjustCostPrice, userId, 0, receivedReasonText)
                        'Audit Log entry
                        auditEntry = InventoryHelpers.FormatAuditLogInfo(SelectedItem.InventoryId, resetToZeroadjustment, "InventoryReceived", "AndroidApp", "SaveInventoryCount", CurrentUser.UserId, reason & ". Save inventory received entry for reset to zero overage.")
                        Await HttpClient.SaveInventoryAuditLogInfo(auditEntry)
                    End If
                End If


                ' Runs only after one of the branches above finished, since any failed call throws
                ' into the Catch first.
                Dim textCommand As String = "Update Inventory Set LastCount = GetDate() Where InventoryId = " & SelectedItem.InventoryId
                Await HttpClient.SQLExecute(textCommand)
                ' The list page is reloaded first and then filtered, so the filter works on the
                ' fresh items including this count.
                Await Ioc.Default.GetRequiredService(Of InventoryCountPageViewModel)().LoadItems()
                Ioc.Default.GetRequiredService(Of InventoryCountPageViewModel)().FilterList()
                'Fire our close modal message
                WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage())
                ' The pop message closing the modal is sent before the confirmation snackbar.
                WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.Text = "Inventory count entry saved.", .TextColor = "white", .BackgroundColor = "darkgreen"})
            Else
                'Nothing to save, so fire off a message to the user and let this modal remain on the screen.
                WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.Text = "Nothing to save. Check the values and try again.", .TextColor = "white", .BackgroundColor = "red"})

            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The modal also stays open on error; writes already sent before the failure are not
            ' undone.
            WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.Text = "Error saving inventory count: " & ex.Message, .TextColor = "white", .BackgroundColor = "red"})
        End Try
    End Function
    'Commands Section

    Public Sub New()
        Try
            ' The handler is an Async Sub, so exceptions cannot reach the command;
            ' MainButtonClicked and SaveCount catch and log them.
            MainButtonCommand = New RelayCommand(Of String)(Async Sub(x) Await MainButtonClicked(x))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

        End Try
    End Sub
End Class
End Namespace
