' Sends the Uber Eats API requests through HttpClient. It fetches the filtered order list and
' pending count, and sends the accept, ready, cancel, ready-time, price-adjust and authorization
' requests for SelectedOrder. GetOrders turns the JSON list into display-ready orders with button
' flags, colours, customer fields and a summary, and prints each newly offered order once. Every
' action call except authorization treats an empty result string as success; otherwise it shows
' the returned text in an error notification sent through WeakReferenceMessenger. Accept always
' refreshes the list afterwards, and cancel refreshes it only on success.
Imports System.Collections.ObjectModel
Imports System.Environment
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
Imports PosExtensions
Imports PosExtensions.MiniReportFormat
Imports PosExtensions.UberEats
Imports PosExtensions.UberEats.Models
Imports PosExtensions.UberEats.Models.UberEatsOrdersListInfo
Imports SettingsHelpers
Imports SettingsHelpers.DataOperations
Imports SettingsHelpers.ErrorReporting
Partial Public Class UberEatsViewModel
Inherits ViewModels.Base.BaseViewModel

#Region " Orders "

    ''' <summary>
    ''' Joins the checked states in a fixed order and trims the trailing comma. For example, Offered
    ''' and Accepted on gives OFFERED,ACCEPTED, and no flags on gives an empty string.
    ''' </summary>
    Private Function StateFromStateId() As String

        Try

            Dim value As String = String.Empty

            If StateFilterOffered Then value &= "OFFERED,"
            If StateFilterAccepted Then value &= "ACCEPTED,"
            If StateFilterHandedOff Then value &= "HANDED_OFF,"
            If StateFilterSucceeded Then value &= "SUCCEEDED,"
            If StateFilterFailed Then value &= "FAILED,"

            Return value.TrimEnd(","c)

        Catch ex As Exception
            ex.WriteErrorLog
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Uses the same scheme as the state filter; for example, Scheduled and Completed on gives
    ''' SCHEDULED,COMPLETED.
    ''' </summary>
    Private Function StatusFromStatusId() As String

        Try

            Dim value As String = String.Empty

            If StatusFilterScheduled Then value &= "SCHEDULED,"
            If StatusFilterActive Then value &= "ACTIVE,"
            If StatusFilterCompleted Then value &= "COMPLETED,"

            Return value.TrimEnd(","c)

        Catch ex As Exception
            ex.WriteErrorLog
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Turns all eight flags off, after which both filter strings are empty.
    ''' </summary>
    Private Sub ResetFilters()

        Try

            StateFilterOffered = False
            StateFilterAccepted = False
            StateFilterHandedOff = False
            StateFilterSucceeded = False
            StateFilterFailed = False

            StatusFilterScheduled = False
            StatusFilterActive = False
            StatusFilterCompleted = False

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Sub

    Public Async Function GetOrders() As Task

        Try

            ' Both filter strings are rebuilt from the current flags on every call.
            Dim ordersList As String = Await HttpClient.UberEatsGetOrdersList(StateFromStateId(), StatusFromStatusId())

            ' Failure is recognised by returned text that begins with error, not by an exception.
            ' A Nothing result throws here and is logged.
            If ordersList.StartsWith("error") Then

                Dim message As String = $"The Uber Eats orders list could not be retrieved. Review the error message and try again.{NewLine}{NewLine}{ordersList}"

                ' When the error mentions OAuth 2.0, a new token is requested at once so the next
                ' refresh can succeed. The error for this attempt is still shown.
                If ordersList.ToLower.Contains("oauth 2.0") Then

                    message &= $"{NewLine}{NewLine}Click the 'Authorize' button with the lock icon to authorize the Uber Eats API."

                    Await UberEatsAccessTokenFromClientCredentials()

                End If

                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = message, .MessageType = NotificationMessageType.Error, .Title = "Uber Eats Orders List Not Retrieved"})

                ' The list is emptied on failure, so no earlier orders stay listed and the Show
                ' handlers find nothing to select.
                Orders = New ObservableCollection(Of UberEatsOrdersListInfo.Datum)

            Else

                Dim ordersListObject As RootObject = JsonConvert.DeserializeObject(Of RootObject)(ordersList)

                ' A response whose data is Nothing yields an empty list rather than an error.
                If ordersListObject.data Is Nothing Then

                    Orders = New ObservableCollection(Of UberEatsOrdersListInfo.Datum)

                Else

                    For Each ordersListObjectDatum As UberEatsOrdersListInfo.Datum In ordersListObject.data

                        ' Only OFFERED orders show the accept button, and only ACCEPTED orders
                        ' show the mark-ready button.
                        ordersListObjectDatum.IsScheduled = ordersListObjectDatum.status = "SCHEDULED"
                        ordersListObjectDatum.AcceptOrderButtonVisible = ordersListObjectDatum.state = "OFFERED"
                        ordersListObjectDatum.MarkOrderReadyButtonVisible = ordersListObjectDatum.state = "ACCEPTED"

                        ordersListObjectDatum.ButtonText = "View Order"

                        ordersListObjectDatum.StatusColor = PosExtensions.UberEats.UberEatsColorConverters.StatusColor(ordersListObjectDatum.status)
                        ordersListObjectDatum.StateColor = PosExtensions.UberEats.UberEatsColorConverters.StateColor(ordersListObjectDatum.state)

                        ' customers(0) needs at least one customer. An order without one throws,
                        ' and the Catch then leaves Orders as it was before this call.
                        ordersListObjectDatum.CustomerName = ordersListObjectDatum.customers(0).name.display_name

                        If ordersListObjectDatum.customers(0).contact IsNot Nothing Then ordersListObjectDatum.CustomerPhone = ordersListObjectDatum.customers(0).contact.phone.number

                        ' The summary must be built after IsScheduled is set, because OrderSummary
                        ' reads that flag.
                        ordersListObjectDatum.OrderSummary = OrderSummary(ordersListObjectDatum)

                        ' printJobsRendered remembers printed ids. An offered order therefore
                        ' prints once while its id stays in the set, even though the timer fetches
                        ' it repeatedly. Orders in other states are not printed here.
                        If ordersListObjectDatum.AcceptOrderButtonVisible AndAlso printJobsRendered.Contains(ordersListObjectDatum.id) = False Then

                            PrintMiniReport(ordersListObjectDatum.OrderSummary, "UberEats Order")

                            printJobsRendered.Add(ordersListObjectDatum.id)

                        End If

                    Next

                    Orders = New ObservableCollection(Of UberEatsOrdersListInfo.Datum)(ordersListObject.data)

                End If

                ordersListObject = Nothing

            End If

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Function

    Private Async Function GetOrderCount() As Task

        Try

            ' A Nothing count resets the badge to zero and hides the icon. Any positive
            ' PendingOrders value shows the icon.
            OrderCount = Await HttpClient.UberEatsGetOrderCount

            OnPropertyChanged("OrderCount")

            If OrderCount IsNot Nothing Then

                ServiceReferences.TransactionButtonsRef.UberEatsPendingOrdersCount = OrderCount.PendingOrders
                ServiceReferences.MainWindowRef.UberEatsIconVisible = OrderCount.PendingOrders > 0

            Else

                ServiceReferences.TransactionButtonsRef.UberEatsPendingOrdersCount = 0
                ServiceReferences.MainWindowRef.UberEatsIconVisible = False

            End If

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Function

    Private Async Function AcceptOrder() As Task

        Try

            ' Zero or less means no minutes were chosen. For example, -1 from
            ' ShowAcceptOrderConfirmation gives 120, while 15 stays 15.
            Dim minutes As Integer = If(SelectedUberEatsMinutes > 0, SelectedUberEatsMinutes, 120)

            Dim result As String = Await HttpClient.UberEatsAcceptOrder(SelectedOrder.id, minutes, "0", CurrentUser.NameFirstLastInitial)

            ' An empty result means the order was accepted, and only then is it saved to the POS
            ' through SaveUberEatsOrderToPos.
            If result = "" Then

                Dim rowId As Integer = Await HttpClient.SaveUberEatsOrderToPos(SelectedOrder.id)

                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = "The Uber Eats order has been accepted.", .MessageType = NotificationMessageType.Information, .Title = "Order Accepted"})

                AcceptOrderConfirmationVisible = False
                AcceptScheduledOrderConfirmationVisible = False

            Else

                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = $"The order has not been accepted. Review the error message and try again.{NewLine}{NewLine}{result}", .MessageType = NotificationMessageType.Error, .Title = "Order Not Accepted"})

            End If

            ' The list reloads after both success and failure, so an accepted order reappears with
            ' its new state and buttons.
            Await GetOrders()

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Function

    Private Async Function MarkOrderReady() As Task

        Try

            ' Unlike accept and cancel, no refresh follows, so the row keeps its mark-ready button
            ' until the next GetOrders.
            Dim result As String = Await HttpClient.UberEatsMarkOrderReady(SelectedOrder.id)

            If result = "" Then

                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = "The Uber Eats order has been marked ready.", .MessageType = NotificationMessageType.Information, .Title = "Order Marked Ready"})

                MarkOrderReadyConfirmationVisible = False

            Else

                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = $"The order has not been marked ready. Review the error message and try again.{NewLine}{NewLine}{result}", .MessageType = NotificationMessageType.Error, .Title = "Order Not Marked Ready"})

            End If

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Function

    Private Async Function CancelOrder() As Task

        Try

            ' The second argument is the typed reason when there is one, otherwise the selected
            ' code, and the code itself always goes third. For example, nothing typed with
            ' STORE_CLOSED picked sends STORE_CLOSED twice. Len returns 0 for Nothing.
            Dim result As String = Await HttpClient.UberEatsCancelOrder(
                SelectedOrder.id,
                If(Len(UberEatsDenyOrderReason) > 0, UberEatsDenyOrderReason, SelectedUberEatsDenyOrderReason.Value),
                SelectedUberEatsDenyOrderReason.Value,
                0)

            If result = "" Then

                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = "The Uber Eats order has been cancelled.", .MessageType = NotificationMessageType.Information, .Title = "Order Cancelled"})

                CancelOrderConfirmationVisible = False

                Await GetOrders()

            Else

                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = $"The order has not been cancelled. Review the error message and try again.{NewLine}{NewLine}{result}", .MessageType = NotificationMessageType.Error, .Title = "Order Not Cancelled"})

            End If

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Function

    Private Async Function UberEatsAccessTokenFromClientCredentials() As Task

        Try

            Dim result As String = Await HttpClient.UberEatsAccessTokenFromClientCredentials(UberEatsSettings.UberEatsClientId, UberEatsSettings.UberEatsClientSecret)

            ' Success is judged by the word error being absent anywhere in the text, unlike the
            ' empty-string check the other calls use.
            If result.Contains("error") = False Then

                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = "The Uber Eats API has been authorized.", .MessageType = NotificationMessageType.Information, .Title = "API Authorized"})

            Else

                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = $"The Uber Eats API could not be authorized. Review the error message and try again.{NewLine}{NewLine}{result}", .MessageType = NotificationMessageType.Error, .Title = "API Not Authorized"})

            End If

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Function

    Private Async Function UpdateOrderReadyTime() As Task

        Try

            ' The currently selected minutes are sent as they are, with none of the 120-minute
            ' fallback that AcceptOrder applies.
            Dim result As String = Await HttpClient.UberEatsUpdateOrderReadyTime(SelectedOrder.id, SelectedUberEatsMinutes)

            If result = "" Then

                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = "The Uber Eats order ready time has been updated.", .MessageType = NotificationMessageType.Information, .Title = "Order Ready Time Updated"})

                UpdateOrderReadyTimeVisible = False

            Else

                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = $"The order ready time has not been updated. Review the error message and try again.{NewLine}{NewLine}{result}", .MessageType = NotificationMessageType.Error, .Title = "Order Ready Time Not Updated"})

            End If

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Function

    Private Async Function AdjustOrderPrice() As Task

        Try

            Dim TaxRate As Double = 0
            Dim Result As String

            ' With VAT pricing, the tax rate sent stays 0. Otherwise it is the sum of the three
            ' components of tax rate 1, times 100; for example, 0.05 + 0.02 + 0 gives 7. A missing
            ' tax row or an empty component throws, and nothing is sent.
            If Not VatTax Then

                Dim tempTax As Tax = Dataservice.Taxes.Where(Function(x) x.TaxRateId = 1).FirstOrDefault
                TaxRate = (tempTax.Tax1Value.Value + tempTax.Tax2Value.Value + tempTax.Tax3Value.Value) * 100

            End If

            ' The amount is sent as the text held in UberEatsAdjustPriceAmount, and the reason as
            ' the selected pair's Value.
            Result = Await HttpClient.UberEatsAdjustOrderPrice(SelectedOrder.id, UberEatsAdjustPriceAmount, TaxRate, SelectedAdjustOrderPriceReason.Value, "rteretert rettte rtetrter")

            If Result = "" Then
                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = "The Uber Eats order total has been updated.", .MessageType = NotificationMessageType.Information, .Title = "Order Total Updated"})
                UpdateOrderReadyTimeVisible = False
            Else
                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Message = $"The order total has not been updated. Review the error message and try again.{NewLine}{NewLine}{Result}", .MessageType = NotificationMessageType.Error, .Title = "Order Total Not Updated"})
            End If

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Function

#End Region

End Class
