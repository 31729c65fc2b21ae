Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia
Imports System.Collections.ObjectModel
Imports SettingsHelpers
Imports NormeVia.ViewModels.Base
Imports LormeTia.StandardMessages

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel


    ''' <summary>
    ''' Runs the checks in order, saves the order, then does the follow-up steps. Each early exit
    ''' happens before SubmitOrderInProgress is set, so the screen stays editable.
    ''' </summary>
    Private Async Function SubmitOrder(Optional ByVal skipDateCheck As Boolean = False, Optional forceRefund As Boolean = False, Optional dontHideOrderEntry As Boolean = False, Optional suppressCustomerNamePrompt As Boolean = False) As Task


        Try

            If SubmitOrderInProgress Then Exit Function

            'Check to see if client is still connected.  Need to do this check for
            'iPad connections
            If Await HttpClient.HeartBeat = False Then
                Exit Function
            End If

            ' forceRefund lets the refund confirmation call back in without showing the dialog
            ' again.
            If IsRefund And Not forceRefund Then
                RefundConfirmationVisible = True
                Exit Function
            End If

            If SplitByItemVisible Then
                Await SplitByItem()
                Exit Function
            End If

            If CombineOrderVisible Then
                Await CombineOrders()
                Exit Function
            End If

            ' If the beverage check throws, the error is logged and the submit goes ahead without
            ' it.
            Try
                If CurrentOrderInfo.OrderType.ForceBeverageSelection Then
                    Dim beverageOk = Await MandatoryBeverageSelected()
                    If beverageOk = False Then
                        GenericErrorTitle = TT_BEVERAGESELECTIONREQUIRED
                        GenericErrorDescription = TT_BEVERAGESELECTIONREQUIREDFOR & " " & CurrentOrderInfo.OrderType.OrderType1 & " " & TT_ORDERS & Environment.NewLine & Environment.NewLine
                        GenericErrorDescription = GenericErrorDescription & TT_SELECTABEVERAGEFOREACHGUEST
                        GenericErrorVisible = True
                        Exit Function
                    End If
                End If

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try



            ' Set only after all checks pass. Every exit after this point must clear it, or later
            ' submits are ignored.
            SubmitOrderInProgress = True

            'Purpose of close for hide order entry is that with tablet POS,
            'a customer will be selecting items on the tablet while the server
            'is prepping the order to be submitted.  Thus, once a
            'submission is made for the order, it should disappear right away.  This submission
            'is processed in the background.
            WeakReferenceMessenger.Default.Send(New XamarinHideOrderEntryMessage())

            GetTotals(CurrentOrderInfo, GuestCheckList)
            DisableSubmitButtons()
            ' Clears the previous order's id while the save is awaited.
            LastOrderIdSubmitted = 0


            LastOrderIdSubmitted = Await SaveOrder(CurrentOrderInfo, GuestCheckList)

            ' SaveOrder returns 0 on any failure, so 0 is treated as a failed save.
            If LastOrderIdSubmitted = 0 Then
                SubmitOrderInProgress = False
                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                                             .Message = TT_ERRORSAVINGORDER & vbNewLine & TT_VERIFYTHATTHEDATASERVICEISONLINEANDTRYAGAIN,
                                             .MessageType = NotificationMessageType.Confirm,
                                             .Title = TT_ERROR})
                WeakReferenceMessenger.Default.Send(New DisplayAlert With {
                                             .Button = TT_OK,
                                             .Message = TT_ERRORSAVINGORDER & vbNewLine & TT_VERIFYTHATTHEDATASERVICEISONLINEANDTRYAGAIN,
                                             .Title = TT_ERROR})
                EnableSubmitButtons()

                Exit Function
            End If


            ' Later steps read the new id from CurrentOrderInfo, including discounts, the receipt,
            ' prep tickets and table status.
            CurrentOrderInfo.OrderId = LastOrderIdSubmitted

            SaveDiscounts()

            If PrintReceiptButtonValue AndAlso IsRefund = False Then
                Await PrintCustomerReceipt(LastOrderIdSubmitted)
            End If


            'UPC scanner does not create a ticket detail entry but creates a guest check.
            'A ticket detail entry is created by the POS accounting mod function
            'if a first ticket detail entry is missing.  On the server side, an
            'integer entry for item status is created by entity framework even
            'though the property is nullable (bug).
            For Each j In GuestCheckList
                For Each t In j.OrderItems
                    ' This runs after the save and before prep tickets, so only the printed copy
                    ' sees the reset status. It affects only items without a ticket detail row.
                    If t.ItemStatusID = LormeTia.Enums.eItemStatusID.CompItem AndAlso t.TicketDetailsId = 0 Then
                        t.ItemStatusID = LormeTia.Enums.eItemStatusID.NewItem
                    End If
                Next
            Next

            'We don't print prep tickets for a refunds
            If IsRefund = False Then
                Await PrintPrepTickets()
            End If

            'ccprodisc
            SaveLoyaltyCardBonus()
            'ccprodisc
            SaveLoyaltyCardCustomer()

            ' A missing order or seating chart id is passed as 0.
            SaveTableStatus(CurrentOrderInfo.OrderId.GetValueOrDefault, CurrentOrderInfo.SeatingChartId.GetValueOrDefault)
            ' Cleared before the shift report so a slow report does not block the next submit. If
            ' the report throws, the outer catch clears it again.
            SubmitOrderInProgress = False

            Await Dataservice.SaveSevenShiftsReceipt(LastOrderIdSubmitted, VatTax)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            SubmitOrderInProgress = False
        End Try

    End Function

    Private Async Function PrintPrepTickets() As Task

        Try


            'PrintPrepTickets - Same function is on cloud.  Function first needs to be made to
            'handle empty tickets on the cloud.  Thus, folder structure is updated.

            Dim printPrepDTO = New PrintPrepTicketsDTO With {
                            .OrderInfo = CurrentOrderInfo,
                            .GuestCheck = GuestCheckList.ToList,
                            .LabelPrinterSettings = Dataservice.LabelPrinterSettings,
                            .LabelPrinterDeviceSettings = Dataservice.LabelPrinterDeviceSettings,
                            .VatTax = VatTax,
                            .RemovedItemsOnly = False,
                            .IsTablet = StartupParameters.IsTabletPos,
                            .PhoneFormatSettings = Dataservice.PhoneFormatSettings,
                            .PrepPrinterSettings = Dataservice.PrepPrinterSettings
                        }

            Await HttpClient.PrintPrepTickets(printPrepDTO)

            ' A second pass with RemovedItemsOnly set to True, so removed items get their own
            ' tickets.
            printPrepDTO = New PrintPrepTicketsDTO With {.OrderInfo = CurrentOrderInfo,
                .GuestCheck = GuestCheckList.ToList,
                .LabelPrinterSettings = Dataservice.LabelPrinterSettings,
                .LabelPrinterDeviceSettings = Dataservice.LabelPrinterDeviceSettings,
                .VatTax = VatTax,
                .RemovedItemsOnly = True,
                .IsTablet = StartupParameters.IsTabletPos,
                .PhoneFormatSettings = Dataservice.PhoneFormatSettings,
                .PrepPrinterSettings = Dataservice.PrepPrinterSettings}

            Await HttpClient.PrintPrepTickets(printPrepDTO)


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function
    ''' <summary>
    ''' Returns the new order id, or 0 if building or sending the order throws.
    ''' </summary>
    Private Async Function SaveOrder(ByVal order As Ticket, ByVal guestChecks As ObservableCollection(Of GuestCheck)) As Task(Of Integer)

        Try

            Dim submitOrderDTO = Await SaveOrderDTO(order, guestChecks)

            Return Await HttpClient.SaveOrder(submitOrderDTO)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function


End Class
End Namespace
