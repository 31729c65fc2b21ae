' Wires the Uber Eats screen's buttons to handlers through CommunityToolkit relay commands, and
' implements the handlers that pick an order or a reason and open the matching panel. Each Show
' handler finds SelectedOrder by id in the Orders collection, so it depends on GetOrders having
' filled that list. The API calls happen later, when MainButtonClicked receives a confirm id and
' reads the selection made here. The filter handlers flip flags that StateFromStateId and
' StatusFromStatusId turn into the query for the next GetOrders. Every handler catches and logs
' its own exceptions, so a failed lookup leaves the panel closed rather than ending the command.
Imports System.Threading
Imports LormeTia
Imports LormeTia.Enums
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports CloudClient
Imports mastercharge
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports PosExtensions.MiniReportFormat
Imports PosExtensions.UberEats
Imports PosExtensions.UberEats.Models
Imports PosExtensions.UberEats.Models.UberEatsOrdersListInfo
Imports SettingsHelpers
Imports SettingsHelpers.DataOperations
Imports SettingsHelpers.ErrorReporting
Partial Public Class UberEatsViewModel
Inherits ViewModels.Base.BaseViewModel

#Region " Commands "

    ''' <summary>
    ''' The command properties hold no command until this runs, so a button bound to one has nothing
    ''' to invoke before then. Every command takes its parameter from the view as a string.
    ''' </summary>
    Private Sub SetCommands()

        Try

            UberEatsMinutesCommand = New RelayCommand(Of String)(Sub(x) UberEatsMinutesClicked(x))

            ShowAcceptOrderConfirmationCommand = New RelayCommand(Of String)(Sub(x) ShowAcceptOrderConfirmation(x))
            ' The cancellation token the toolkit passes in is ignored, so a running
            ' MainButtonClicked or filter refresh cannot be cancelled through the command. By
            ' default the toolkit's AsyncRelayCommand reports CanExecute as false while a previous
            ' run is still awaiting.
            MainButtonCommand = New AsyncRelayCommand(Of String)(Function(x As String, token As CancellationToken) MainButtonClicked(x))

            StateFilterCommand = New AsyncRelayCommand(Of String)(Function(x As String, token As CancellationToken) StateFilterClicked(x))
            StatusFilterCommand = New AsyncRelayCommand(Of String)(Function(x As String, token As CancellationToken) StatusFilterClicked(x))

            ShowOrderSummaryCommand = New RelayCommand(Of String)(Sub(x) ShowOrderSummary(x))
            ShowMarkOrderReadyConfirmationCommand = New RelayCommand(Of String)(Sub(x) ShowMarkOrderReadyConfirmation(x))
            ShowCancelOrderConfirmationCommand = New RelayCommand(Of String)(Sub(x) ShowCancelOrderConfirmation(x))
            ShowManageOrderCommand = New RelayCommand(Of String)(Sub(x) ShowManageOrder(x))

            CancelReasonCommand = New RelayCommand(Of String)(Sub(x) UberEatsCancelReasonClicked(x))

            ItemOutOfStockCommand = New RelayCommand(Of String)(Sub(x) ItemOutOfStockClicked(x))
            AdjustOrderPriceReasonCommand = New RelayCommand(Of String)(Sub(x) AdjustOrderPriceReasonClicked(x))

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

    Private Sub AdjustOrderPriceReasonClicked(ByVal reason As String)

        Try

            ' FirstOrDefault yields Nothing when no reason has that Value, which clears the
            ' selection. AdjustOrderPrice later reads SelectedAdjustOrderPriceReason.Value.
            SelectedAdjustOrderPriceReason = AdjustOrderPriceReasons.Where(Function(x) x.Value = reason).FirstOrDefault

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

#End Region

#Region " Filters "

    Private Async Function StateFilterClicked(ByVal state As String) As Task

        Try

            ' Each recognised key flips one state flag. An unknown key changes nothing but still
            ' triggers the refresh below. A flag that is off drops its state from the list
            ' StateFromStateId builds.
            Select Case state

                Case "offered" : StateFilterOffered = Not StateFilterOffered
                Case "accepted" : StateFilterAccepted = Not StateFilterAccepted
                Case "handedoff" : StateFilterHandedOff = Not StateFilterHandedOff
                Case "succeeded" : StateFilterSucceeded = Not StateFilterSucceeded
                Case "failed" : StateFilterFailed = Not StateFilterFailed

            End Select

            ' The list refreshes only while the Uber Eats screen is visible. Otherwise the new
            ' filter takes effect on the next GetOrders, such as the one the timer runs.
            If ServiceReferences.MainWindowRef.UberEatsVisible Then Await GetOrders()

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Function

    Private Async Function StatusFilterClicked(ByVal status As String) As Task

        Try

            ' Works like the state filters, with keys for the scheduled, active and completed
            ' flags that StatusFromStatusId reads.
            Select Case status

                Case "scheduled" : StatusFilterScheduled = Not StatusFilterScheduled
                Case "active" : StatusFilterActive = Not StatusFilterActive
                Case "completed" : StatusFilterCompleted = Not StatusFilterCompleted

            End Select

            If ServiceReferences.MainWindowRef.UberEatsVisible Then Await GetOrders()

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Function

#End Region

#Region " Minutes "

    Private Sub UberEatsMinutesClicked(ByVal minutes As String)

        Try

            ' The minutes text from the button is stored as it is. AcceptOrder and
            ' UpdateOrderReadyTime later read this value as the number of minutes to send.
            SelectedUberEatsMinutes = minutes

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

#End Region

#Region " Accept Order "

    Private Sub ShowAcceptOrderConfirmation(ByVal id As String)

        Try

            ' Nothing is matched when the id has left Orders since the last refresh. Reading
            ' IsScheduled then throws, and the Catch logs it without opening a panel.
            SelectedOrder = Orders.Where(Function(x) x.id = id).FirstOrDefault

            If SelectedOrder.IsScheduled Then

                ' Scheduled orders get no minutes choice. Their target delivery window is shown as
                ' text in a separate confirmation panel.
                ScheduledOrderStartTime = SelectedOrder.scheduled_order_target_delivery_time_range.start_time.ToString
                ScheduledOrderEndTime = SelectedOrder.scheduled_order_target_delivery_time_range.end_time.ToString

                AcceptScheduledOrderConfirmationVisible = True

            Else

                ' -1 marks that no minutes were picked. AcceptOrder turns any value of zero or
                ' less into 120, so confirming without a choice accepts with 120 minutes (-1 > 0
                ' is false).
                SelectedUberEatsMinutes = -1

                AcceptOrderConfirmationVisible = True

            End If

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

#End Region

#Region " Order Summary "

    Private Sub ShowOrderSummary(ByVal id As String)

        Try

            ' No request is made here. The order data, including its OrderSummary text, comes from
            ' the list loaded by the last GetOrders.
            SelectedOrder = Orders.Where(Function(x) x.id = id).FirstOrDefault

            OrderSummaryVisible = True

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

#End Region

#Region " Mark Order Ready "

    Private Sub ShowMarkOrderReadyConfirmation(ByVal id As String)

        Try

            ' MarkOrderReady acts on whichever order is selected here when the confirm button
            ' later sends markorderreadyconfirm.
            SelectedOrder = Orders.Where(Function(x) x.id = id).FirstOrDefault

            MarkOrderReadyConfirmationVisible = True

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

#End Region

#Region " Cancel Order "

    Private Sub ShowCancelOrderConfirmation(ByVal id As String)

        Try

            ' Both reason fields are cleared before the panel opens, so a reason from an earlier
            ' order is not carried over. CancelOrder prefers the typed UberEatsDenyOrderReason
            ' when it is non-empty, and otherwise uses this pair's Value.
            SelectedUberEatsDenyOrderReason = New DescriptionStringValuePair With {.Value = "", .Description = ""}
            UberEatsDenyOrderReason = String.Empty

            SelectedOrder = Orders.Where(Function(x) x.id = id).FirstOrDefault

            CancelOrderConfirmationVisible = True

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

    Private Sub UberEatsCancelReasonClicked(ByVal value As String)

        Try

            ' The picked pair's Value is what CancelOrder sends as the reason code. An unknown
            ' value leaves Nothing, and CancelOrder then throws on .Value and logs it.
            SelectedUberEatsDenyOrderReason = UberEatsDenyOrderReasons.Where(Function(x) x.Value = value).FirstOrDefault

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

#End Region

#Region " Manage Order "

    ''' <summary>
    ''' This is an Async Sub, so the command cannot await it. The Catch here is what keeps an
    ''' exception from escaping to the synchronization context.
    ''' </summary>
    Private Async Sub ShowManageOrder(ByVal id As String)

        Try

            ' The details response is only parsed and written to the console. An order whose
            ' details have no carts throws at carts(0), and the Catch then skips opening the
            ' panel.
            Dim result As String = Await HttpClient.UberEatsGetOrderDetails(id)

            If result IsNot Nothing Then

                Dim orderInfo As UberEatsOrderDetailsInfo.Root = JsonConvert.DeserializeObject(Of UberEatsOrderDetailsInfo.Root)(result)

                If orderInfo IsNot Nothing Then

                    Console.WriteLine(orderInfo.order.id.ToString)
                    For Each item In orderInfo.order.carts(0).items
                        Console.WriteLine(item.title)
                    Next

                End If

            End If

            SelectedOrder = Orders.Where(Function(x) x.id = id).FirstOrDefault

            ' FillOutOfStockList reads SelectedOrder, so the selection must be set before it runs.
            FillOutOfStockList()

            ManageOrderVisible = True

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

#End Region

End Class
