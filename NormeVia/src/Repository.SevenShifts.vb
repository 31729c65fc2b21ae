' Pushes point-of-sale tickets to 7shifts as receipts and voids them there, as part of the
' Repository that implements IRepository. The ticket's ThirdPartyId column is the shared link
' between them. SaveSevenShiftsReceipt creates a remote receipt when that column is empty and
' writes the returned id back, and later saves update that receipt. VoidOrderSevenShifts acts only
' once an id is stored, so a ticket must be saved before a void has any effect. Both methods do
' nothing unless 7shifts is enabled, report results through WeakReferenceMessenger messages,
' optionally store a request/response log, and write exceptions to the error log.
Imports LormeTia
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging

Imports PosExtensions
Imports SettingsHelpers

Partial Public Class Repository
Implements IRepository

#Region "Seven Shifts"

    ''' <summary>
    ''' Awaiting this does not fault for errors raised inside the Try. An exception from the order
    ''' fetch, the API call or the database write jumps to the Catch, and the remaining steps, such
    ''' as notifications and logging, are skipped.
    ''' </summary>
    Private Async Function SaveSevenShiftsReceipt(orderId As Integer, vatTax As Boolean) As Task Implements IRepository.SaveSevenShiftsReceipt
        Try
            If SevenShiftsSettings.SevenShiftsEnabled = True Then

                Dim ord As Ticket = Await HttpClient.GetOrder(orderId)
                Dim detail As IEnumerable(Of TicketDetail) = Await HttpClient.GetOrderDetails(orderId, 25, False, AppTheme.AppThemeDarkString)

                Dim command As String = String.Empty
                Dim description As String = String.Empty
                Dim transactionType As String = String.Empty

                Dim sevenRec As PosExtensions.SevenShifts.Models.SevenShiftsReceipt.Rootobject = SevenShiftsApi.CreateReceipt(ord, detail, vatTax)

                Dim response As PosExtensions.SevenShifts.Models.SevenShiftsPosResponse

                ' A missing or empty ThirdPartyId means no remote receipt exists yet, so a new one
                ' is posted. Otherwise the stored id, for example "abc", addresses the existing
                ' receipt for an update. The three strings set here feed the messages and the log
                ' entry below.
                If ord.ThirdPartyId Is Nothing OrElse ord.ThirdPartyId = String.Empty Then
                    command = "saved"
                    description = "Save"
                    transactionType = "new receipt"

                    response = Await SevenShiftsApi.NewReceipt(sevenRec)
                Else
                    command = "updated"
                    description = "Update"
                    transactionType = "update receipt"

                    response = Await SevenShiftsApi.UpdateReceipt(sevenRec, ord.ThirdPartyId)
                End If

                Dim title As String
                Dim msg As String

                If response.IsSuccessful = True Then
                    title = "7shifts " & description & " Receipt Successful"
                    msg = "The 7shifts order has been " & command & " with receipt_id = " & response.ReceiptId & " And uuid = " & response.Id

                    ' On every success, including updates, the returned id is written to the
                    ' ticket so the next save or void targets it. Single quotes in the id are
                    ' doubled to keep it inside the SQL literal, and orderId is an Integer, so
                    ' only digits are appended.
                    Dim sql As String = "Update Tickets Set ThirdPartyId = '" & Replace(response.Id, "'", "''") & "' Where TicketId = " & orderId
                    Await HttpClient.SQLExecute(sql)

                    ' Success messages depend on the notifications setting, while the failure
                    ' branch below sends its messages regardless of it.
                    If SevenShiftsSettings.SevenShiftsNotificationsEnabled = True Then
                        Dim m As New XamarinSnackBarMessage With {.Text = msg, .BackgroundColor = "darkgreen", .TextColor = "white"}
                        WeakReferenceMessenger.Default.Send(m)

                        Dim m2 As New NotificationMessageInfo With {.MessageType = NotificationMessageType.SuccessNotification, .Title = title, .Message = msg}
                        WeakReferenceMessenger.Default.Send(m2)
                    End If
                Else
                    title = "7shifts " & description & " Receipt Failed"
                    msg = "The 7shifts receipt could not be " & command & ". Recall order #" & orderId & " and try again. If logging is enabled, check the back office 7shifts log for additional info."

                    Dim m As New XamarinSnackBarMessage With {.Text = title & " " & response.ErrorMessage, .BackgroundColor = "red", .TextColor = "white"}
                    WeakReferenceMessenger.Default.Send(m)

                    Dim m2 As New NotificationMessageInfo With {.MessageType = NotificationMessageType.WarningNotification, .Title = title, .Message = msg & " Error detail: " & response.ErrorMessage}
                    WeakReferenceMessenger.Default.Send(m2)
                End If

                ' The raw request and response are logged whether the call succeeded or not. A
                ' failure while saving the log is caught below like any other exception.
                If SevenShiftsSettings.SevenShiftsLoggingEnabled = True Then
                    Dim log As New SevenShiftsLogInfo With {
                        .TransactionType = transactionType,
                            .TimeStamp = Now,
                            .Status = If(response.IsSuccessful = True, "ok", "error"),
                            .Request = response.Request,
                            .Response = response.Response
                        }
                    Await HttpClient.SaveSevenShiftsLog(log)
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function VoidOrderSevenShifts(orderId As Integer, vatTax As Boolean) As Task Implements IRepository.VoidOrderSevenShifts
        Try
            If SevenShiftsSettings.SevenShiftsEnabled = True Then
                ' Unlike the save path, the order is read through OrderEntry and no ticket details
                ' are fetched.
                Dim ord As Ticket = Await OrderEntry.GetOrder(orderId)

                ' Without a stored ThirdPartyId no receipt exists, so there is nothing to void.
                If ord.ThirdPartyId Is Nothing OrElse ord.ThirdPartyId = String.Empty Then
                    Exit Function
                End If

                Dim transactionType As String = "void receipt"

                ' The void is sent as an update of the existing receipt. The receipt is rebuilt
                ' from the order with Nothing for the details, then its totals are zeroed and its
                ' status set to voided before it is posted to the stored id.
                Dim req As PosExtensions.SevenShifts.Models.SevenShiftsReceipt.Rootobject = SevenShiftsApi.CreateReceipt(ord, Nothing, vatTax)
                req.net_total = 0
                req.gross_total = 0
                req.status = "voided"

                ' The ticket's ThirdPartyId is left in place after the void, so a later save would
                ' update this same remote receipt.
                Dim response As PosExtensions.SevenShifts.Models.SevenShiftsPosResponse = Await SevenShiftsApi.UpdateReceipt(req, ord.ThirdPartyId)

                Dim title As String
                Dim msgText As String

                If response.IsSuccessful = True Then
                    title = "7shifts Receipt Voided"
                    msgText = "The 7shifts receipt has been voided successfully."

                    If SevenShiftsSettings.SevenShiftsNotificationsEnabled = True Then
                        Dim m As New XamarinSnackBarMessage With {.Text = msgText, .BackgroundColor = "darkgreen", .TextColor = "white"}
                        WeakReferenceMessenger.Default.Send(m)

                        Dim m2 As New NotificationMessageInfo With {.MessageType = NotificationMessageType.SuccessNotification, .Title = title, .Message = msgText}
                        WeakReferenceMessenger.Default.Send(m2)
                    End If
                Else
                    title = "7shifts Receipt Void Failed"
                    msgText = "The 7shifts receipt could not be voided. If logging is enabled, check the back office 7shifts log for additional info."

                    Dim m As New XamarinSnackBarMessage With {.Text = title & " " & response.ErrorMessage, .BackgroundColor = "red", .TextColor = "white"}
                    WeakReferenceMessenger.Default.Send(m)

                    Dim m2 As New NotificationMessageInfo With {.MessageType = NotificationMessageType.WarningNotification, .Title = title, .Message = msgText & " Error detail: " & response.ErrorMessage}
                    WeakReferenceMessenger.Default.Send(m2)
                End If

                If SevenShiftsSettings.SevenShiftsLoggingEnabled = True Then
                    Dim log As New SevenShiftsLogInfo With {
                        .TransactionType = transactionType,
                            .TimeStamp = Now,
                            .Status = If(response.IsSuccessful = True, "ok", "error"),
                            .Request = response.Request,
                            .Response = response.Response
                        }
                    Await HttpClient.SaveSevenShiftsLog(log)
                End If
            End If

        Catch ex As Exception
            ' Errors are written to the error log and not rethrown, so callers awaiting the void
            ' see it complete normally.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region


End Class
