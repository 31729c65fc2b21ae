' Voids one payment transaction on the current order. Room charges go to Cloudbeds first when that
' interface is on, and are voided locally only if Cloudbeds reports success. Other transactions
' are tagged and voided locally. Both paths end the same way: the order status is resent, a
' customer receipt is triggered when that call returns True, and the order is reloaded with its
' current cashier, drawer and screen settings. Each method writes exceptions to the error log and
' does not rethrow them, so callers get no exception.
Imports LormeTia
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers
Imports PosExtensions
Imports PosExtensions.Utilities
Imports CommunityToolkit.Mvvm.DependencyInjection

Namespace ViewModels.Settle

    Partial Public Class SettleScreenViewModel
        Inherits NormeVia.ViewModels.Base.BaseViewModel

        ''' <summary>
        ''' Finds the transaction by id in TransactionsList and handles only the first match. If
        ''' nothing matches, nothing is voided, but the order status update and reload below still
        ''' run.
        ''' </summary>
        Private Async Function VoidTransaction(transactionId As Integer) As Task

            Try

                For Each t As Transaction In TransactionsList

                    If t.TransactionId = transactionId Then

                        'Tag with Void
                        '--------------------------------------------
                        If t.TransactionTypeId = eTransactionType.RoomCharge AndAlso CloudbedsUtilities.CloudbedsInterfaceEnabled Then
                            '*** Cloudbeds posting
                            Await VoidCloudbedsTransaction(t.TransactionId)
                            ' Returning here skips the status update and reload below, because
                            ' CloudbedsVoidShowResponse does those itself and only after a
                            ' successful void.
                            Return
                        Else

                            Dim s = Await HttpClient.UserFullName(CurrentOrder.CashierUserId)

                            ' The tag joins the void text, the order type text and the cashier's
                            ' full name with " /". It is cut to 100 characters, then single quotes
                            ' are doubled so they stay inside the SQL string literal.
                            Dim extInfo = TT_VOID & " /" & CurrentOrder.OrderTypeText & " /" & s
                            Dim q = "Update Transactions Set ExtendedInfo ='" & Strings.Left(extInfo, 100).Replace("'", "''") & "' Where TransactionId = " & transactionId
                            Await Dataservice.SqlExecute(q)
                            ' The tag is written before the void call, so the row keeps the tag
                            ' even if this call throws.
                            Await HttpClient.VoidTransaction(t, CurrentOrder.CashierUserId)

                        End If    'Cloudbeds tran type 6 transaction

                        Exit For

                    End If    'Transaction Id matched
                Next    'Trans loop

                If Await HttpClient.SetOrderStatus(CurrentOrder) Then
                    Utilities.MiscUtilities.ExternalTriggerCustomerReceipt(CurrentOrder.OrderId.GetValueOrDefault)
                End If

                Await LoadOrder(CurrentOrder.OrderId.GetValueOrDefault, CurrentOrder.CashierUserId, CurrentOrder.CashDrawerId, CurrentOrder.QuickServe, 0, False, CurrentOrder.StayOnOrderEntryScreen)


            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

        ''' <summary>
        ''' Gathers what Cloudbeds needs for the void. It loads the stored transaction, then finds
        ''' the room charge through its ExtAuthCode (0 when that is empty). The room charge's
        ''' previously sent request and response are then passed to PostVoidItem.
        ''' </summary>
        Private Async Function VoidCloudbedsTransaction(transactionId As Integer) As Task

            Try

                Dim tran = Await HttpClient.GetTransaction(transactionId)
                Dim roomCharge = Await HttpClient.GetRoomCharge(tran.ExtAuthCode.GetValueOrDefault)

                Dim apiToken = Await GetStringSetting("CloudbedsApiToken")

                ' The wait notice goes out before the post because the Cloudbeds reply may take a
                ' while.
                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                    .Message = "It make take a moment to receive the transaction void results from Cloudbeds.",
                    .MessageType = NotificationMessageType.Info,
                    .Title = "Please wait"})

                'Post the void request here
                Dim cloudbedsVm As CloudbedsViewModel = Ioc.Default.GetRequiredService(Of CloudbedsViewModel)

                Dim result As Boolean = Await cloudbedsVm.PostVoidItem(roomCharge.PMSSent, roomCharge.PMSResponse)

                Await CloudbedsVoidShowResponse(result, tran)
                Return

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

        Private Async Function CloudbedsVoidShowResponse(isSuccessful As Boolean, transaction As Transaction) As Task

            Try
                ' The local void runs only after Cloudbeds confirms, which keeps the two systems
                ' in step. On failure nothing changes locally and the user is told to check the
                ' values and retry.
                If isSuccessful Then

                    'We successfully voided the item in Cloudbeds
                    Await HttpClient.VoidTransaction(transaction, CurrentOrder.CashierUserId)

                    'Send the order status change
                    If Await HttpClient.SetOrderStatus(CurrentOrder) Then
                        Utilities.MiscUtilities.ExternalTriggerCustomerReceipt(CurrentOrder.OrderId.GetValueOrDefault)
                    End If

                    Await LoadOrder(CurrentOrder.OrderId.GetValueOrDefault, CurrentOrder.CashierUserId, CurrentOrder.CashDrawerId, CurrentOrder.QuickServe, 0, False, CurrentOrder.StayOnOrderEntryScreen)

                    WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                        .Message = "The Cloudbeds transaction has been voided",
                        .MessageType = NotificationMessageType.Success,
                        .Title = "Transaction Voided"})

                Else

                    WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                        .Message = "The Cloudbeds transaction could not be voided. Check the values and try again.",
                        .MessageType = NotificationMessageType.ErrorMessage,
                        .Title = "Void Error"})

                End If


            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Function

    End Class

End Namespace
