' Exposes localized interface strings as read-only properties of the shared view-model base, and
' adds async helpers for printing customer receipts, printing account statements and sending
' email. Each text property forwards to the member of the same name on Dataservice every time it
' is read, so no copy of the text is kept in this class. The helpers call the data service's HTTP
' client, report results through the default WeakReferenceMessenger, and catch every exception
' into SettingsHelpers.ErrorLog, so awaiting callers always see a completed task. The email path
' runs from the event handler into SendEmail, then to the service, and ends in a notification
' message.
Imports LormeTia
Imports NormeVia.ViewModels.Base.Repository
Imports NormeVia.ViewModels.Messages
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions
Imports PosExtensions.Utilities

Namespace ViewModels.Base
    Partial Public MustInherit Class BaseViewModel
        Inherits ObservableObject

#Region "LocalizedText"
        ''' <summary>
        ''' Every property in this region uses the same pattern: a getter with no backing field that
        ''' reads Dataservice on each access. If Dataservice changes its text, the next read returns
        ''' the new value. A bound view only re-reads when a change notification for the property
        ''' name arrives, and this file raises none. To add a string, add the matching Dataservice
        ''' member first, or this getter will not compile.
        ''' </summary>
        Public ReadOnly Property TT_TO As String
            Get
                ' If Dataservice is Nothing when a view reads this, the access throws a
                ' NullReferenceException. The same holds for every getter in this file.
                Return Dataservice.TT_TO
            End Get
        End Property
        Public ReadOnly Property TT_TOTAL As String
            Get
                Return Dataservice.TT_TOTAL
            End Get
        End Property
        Public ReadOnly Property TT_TOTALAMOUNT As String
            Get
                Return Dataservice.TT_TOTALAMOUNT
            End Get
        End Property
        Public ReadOnly Property TT_TOTALINCLUDINGGRATUITY As String
            Get
                Return Dataservice.TT_TOTALINCLUDINGGRATUITY
            End Get
        End Property
        Public ReadOnly Property TT_TOTALSALES As String
            Get
                Return Dataservice.TT_TOTALSALES
            End Get
        End Property
        Public ReadOnly Property TT_TOTALSPENT As String
            Get
                Return Dataservice.TT_TOTALSPENT
            End Get
        End Property
        Public ReadOnly Property TT_TRACKDATA As String
            Get
                Return Dataservice.TT_TRACKDATA
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTION As String
            Get
                Return Dataservice.TT_TRANSACTION
            End Get
        End Property
        ''' <summary>
        ''' The underscore-separated names are kept exactly as they stand. Renaming one here without
        ''' renaming its Dataservice member, or the other way round, breaks the forwarding line.
        ''' </summary>
        Public ReadOnly Property TT_TRANSACTION_ERROR As String
            Get
                Return Dataservice.TT_TRANSACTION_ERROR
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTION_SUCCESSFUL As String
            Get
                Return Dataservice.TT_TRANSACTION_SUCCESSFUL
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTIONAMOUNT As String
            Get
                Return Dataservice.TT_TRANSACTIONAMOUNT
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTIONBUTTONS As String
            Get
                Return Dataservice.TT_TRANSACTIONBUTTONS
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTIONBUTTONSBACKGROUND As String
            Get
                Return Dataservice.TT_TRANSACTIONBUTTONSBACKGROUND
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTIONCOMPLETE As String
            Get
                Return Dataservice.TT_TRANSACTIONCOMPLETE
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTIONDETAILS As String
            Get
                Return Dataservice.TT_TRANSACTIONDETAILS
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTIONHISTORY As String
            Get
                Return Dataservice.TT_TRANSACTIONHISTORY
            End Get
        End Property
        ''' <summary>
        ''' The mixed casing differs from its neighbours. Visual Basic resolves the Dataservice
        ''' member without regard to case, but anything that looks the property up by its name
        ''' string sees this casing, so changing it changes the public name.
        ''' </summary>
        Public ReadOnly Property TT_TransactionId As String
            Get
                Return Dataservice.TT_TransactionId
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTIONINPROGRESS As String
            Get
                Return Dataservice.TT_TRANSACTIONINPROGRESS
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTIONLOG As String
            Get
                Return Dataservice.TT_TRANSACTIONLOG
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTIONLOGTHISPOSONLY As String
            Get
                Return Dataservice.TT_TRANSACTIONLOGTHISPOSONLY
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTIONRESULTS As String
            Get
                Return Dataservice.TT_TRANSACTIONRESULTS
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTIONS As String
            Get
                Return Dataservice.TT_TRANSACTIONS
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTIONS_PROCESSED_USING As String
            Get
                Return Dataservice.TT_TRANSACTIONS_PROCESSED_USING
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTIONSAVED As String
            Get
                Return Dataservice.TT_TRANSACTIONSAVED
            End Get
        End Property
        ''' <summary>
        ''' This is distinct from TT_TRANSACTIONS just above. Each property maps one-to-one to its
        ''' own Dataservice member, so near-duplicate names must not be merged.
        ''' </summary>
        Public ReadOnly Property TT_TRANSACTIONSCOUNT As String
            Get
                Return Dataservice.TT_TRANSACTIONSCOUNT
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTIONSUCCESSFUL As String
            Get
                Return Dataservice.TT_TRANSACTIONSUCCESSFUL
            End Get
        End Property
        Public ReadOnly Property TT_TRANSACTIONTYPE As String
            Get
                Return Dataservice.TT_TRANSACTIONTYPE
            End Get
        End Property
        Public ReadOnly Property TT_TRANSFER As String
            Get
                Return Dataservice.TT_TRANSFER
            End Get
        End Property
        Public ReadOnly Property TT_TRANSFERDRIVER As String
            Get
                Return Dataservice.TT_TRANSFERDRIVER
            End Get
        End Property
        Public ReadOnly Property TT_TRANSFERSERVER As String
            Get
                Return Dataservice.TT_TRANSFERSERVER
            End Get
        End Property
        Public ReadOnly Property TT_TRYAGAIN As String
            Get
                Return Dataservice.TT_TRYAGAIN
            End Get
        End Property
        Public ReadOnly Property TT_TURNOFFAUTOMATICSTARTUP As String
            Get
                Return Dataservice.TT_TURNOFFAUTOMATICSTARTUP
            End Get
        End Property
        Public ReadOnly Property TT_TURNOFFPRACTICEMODE As String
            Get
                Return Dataservice.TT_TURNOFFPRACTICEMODE
            End Get
        End Property
        Public ReadOnly Property TT_TURNONAUTOMATICSTARTUP As String
            Get
                Return Dataservice.TT_TURNONAUTOMATICSTARTUP
            End Get
        End Property
        Public ReadOnly Property TT_TURNONPRACTICEMODE As String
            Get
                Return Dataservice.TT_TURNONPRACTICEMODE
            End Get
        End Property
        Public ReadOnly Property TT_TYPE As String
            Get
                Return Dataservice.TT_TYPE
            End Get
        End Property
        Public ReadOnly Property TT_UNBLOCK As String
            Get
                Return Dataservice.TT_UNBLOCK
            End Get
        End Property
        Public ReadOnly Property TT_UNDOCHANGES As String
            Get
                Return Dataservice.TT_UNDOCHANGES
            End Get
        End Property
        Public ReadOnly Property TT_UNDOCHECKIN As String
            Get
                Return Dataservice.TT_UNDOCHECKIN
            End Get
        End Property
        Public ReadOnly Property TT_UNDOCOMPITEM As String
            Get
                Return Dataservice.TT_UNDOCOMPITEM
            End Get
        End Property
        Public ReadOnly Property TT_UNDOREFUND As String
            Get
                Return Dataservice.TT_UNDOREFUND
            End Get
        End Property
        Public ReadOnly Property TT_UNDOREMOVEITEM As String
            Get
                Return Dataservice.TT_UNDOREMOVEITEM
            End Get
        End Property
        Public ReadOnly Property TT_UNDOSPLIT As String
            Get
                Return Dataservice.TT_UNDOSPLIT
            End Get
        End Property
        Public ReadOnly Property TT_UNREAD As String
            Get
                Return Dataservice.TT_UNREAD
            End Get
        End Property
        Public ReadOnly Property TT_UPDATE As String
            Get
                Return Dataservice.TT_UPDATE
            End Get
        End Property
        Public ReadOnly Property TT_UPDATEORDER As String
            Get
                Return Dataservice.TT_UPDATEORDER
            End Get
        End Property
        Public ReadOnly Property TT_UPDATERESERVATION As String
            Get
                Return Dataservice.TT_UPDATERESERVATION
            End Get
        End Property
        Public ReadOnly Property TT_UPDATEROOM As String
            Get
                Return Dataservice.TT_UPDATEROOM
            End Get
        End Property
        Public ReadOnly Property TT_UPDATESTATUS As String
            Get
                Return Dataservice.TT_UPDATESTATUS
            End Get
        End Property
        Public ReadOnly Property TT_UPDATEWEBSITE As String
            Get
                Return Dataservice.TT_UPDATEWEBSITE
            End Get
        End Property
        Public ReadOnly Property TT_UPTO As String
            Get
                Return Dataservice.TT_UPTO
            End Get
        End Property
        Public ReadOnly Property TT_USEALTERNATEADDRESS As String
            Get
                Return Dataservice.TT_USEALTERNATEADDRESS
            End Get
        End Property
        Public ReadOnly Property TT_USEPRIMARYADDRESS As String
            Get
                Return Dataservice.TT_USEPRIMARYADDRESS
            End Get
        End Property
        Public ReadOnly Property TT_USER As String
            Get
                Return Dataservice.TT_USER
            End Get
        End Property
        Public ReadOnly Property TT_UserId As String
            Get
                Return Dataservice.TT_UserId
            End Get
        End Property
        Public ReadOnly Property TT_USERNAME As String
            Get
                Return Dataservice.TT_USERNAME
            End Get
        End Property
        Public ReadOnly Property TT_VERIFYANDSAVECARDINFO As String
            Get
                Return Dataservice.TT_VERIFYANDSAVECARDINFO
            End Get
        End Property
        ''' <summary>
        ''' Long sentence-style keys are forwarded like short ones. The full text lives in
        ''' Dataservice and is not built or shortened here.
        ''' </summary>
        Public ReadOnly Property TT_VERIFYTHATTHEDATASERVICEISONLINEANDTRYAGAIN As String
            Get
                Return Dataservice.TT_VERIFYTHATTHEDATASERVICEISONLINEANDTRYAGAIN
            End Get
        End Property
        Public ReadOnly Property TT_VERYCOLD As String
            Get
                Return Dataservice.TT_VERYCOLD
            End Get
        End Property
        Public ReadOnly Property TT_VERYHOT As String
            Get
                Return Dataservice.TT_VERYHOT
            End Get
        End Property
        Public ReadOnly Property TT_VIEWORDER As String
            Get
                Return Dataservice.TT_VIEWORDER
            End Get
        End Property
        Public ReadOnly Property TT_VIEWORDERS As String
            Get
                Return Dataservice.TT_VIEWORDERS
            End Get
        End Property
        Public ReadOnly Property TT_VOICEAUTH As String
            Get
                Return Dataservice.TT_VOICEAUTH
            End Get
        End Property
        Public ReadOnly Property TT_VOID As String
            Get
                Return Dataservice.TT_VOID
            End Get
        End Property
        ''' <summary>
        ''' Like every entry, this returns whatever string Dataservice holds. It does not format or
        ''' substitute values into the text.
        ''' </summary>
        Public ReadOnly Property TT_VOIDASALEVERIFYACCESSIFWISHRUNSALEAGAIN As String
            Get
                Return Dataservice.TT_VOIDASALEVERIFYACCESSIFWISHRUNSALEAGAIN
            End Get
        End Property
        Public ReadOnly Property TT_VOIDDEPOSITCONFIRMATION As String
            Get
                Return Dataservice.TT_VOIDDEPOSITCONFIRMATION
            End Get
        End Property
        Public ReadOnly Property TT_VOIDINGDEPOSITINCREASECASHANDLIABILITY As String
            Get
                Return Dataservice.TT_VOIDINGDEPOSITINCREASECASHANDLIABILITY
            End Get
        End Property
        Public ReadOnly Property TT_VOIDORDER As String
            Get
                Return Dataservice.TT_VOIDORDER
            End Get
        End Property
        Public ReadOnly Property TT_VOIDS As String
            Get
                Return Dataservice.TT_VOIDS
            End Get
        End Property
        Public ReadOnly Property TT_VOIDSCOUNT As String
            Get
                Return Dataservice.TT_VOIDSCOUNT
            End Get
        End Property
        Public ReadOnly Property TT_VOIDSTOTAL As String
            Get
                Return Dataservice.TT_VOIDSTOTAL
            End Get
        End Property
        Public ReadOnly Property TT_VOIDTRANSACTION As String
            Get
                Return Dataservice.TT_VOIDTRANSACTION
            End Get
        End Property
        Public ReadOnly Property TT_VOIDTRANSACTIONCONFIRMATION As String
            Get
                Return Dataservice.TT_VOIDTRANSACTIONCONFIRMATION
            End Get
        End Property
        Public ReadOnly Property TT_WAITINGFORDEVICE As String
            Get
                Return Dataservice.TT_WAITINGFORDEVICE
            End Get
        End Property
        Public ReadOnly Property TT_WAITINGFORSERVICE As String
            Get
                Return Dataservice.TT_WAITINGFORSERVICE
            End Get
        End Property
        Public ReadOnly Property TT_WAITINGLIST As String
            Get
                Return Dataservice.TT_WAITINGLIST
            End Get
        End Property
        Public ReadOnly Property TT_WAITTIME As String
            Get
                Return Dataservice.TT_WAITTIME
            End Get
        End Property
        Public ReadOnly Property TT_WALKEDOUT As String
            Get
                Return Dataservice.TT_WALKEDOUT
            End Get
        End Property
        Public ReadOnly Property TT_WARNING As String
            Get
                Return Dataservice.TT_WARNING
            End Get
        End Property
        Public ReadOnly Property TT_WARNINGTHISBARTABISPREAUTHORIZED As String
            Get
                Return Dataservice.TT_WARNINGTHISBARTABISPREAUTHORIZED
            End Get
        End Property
        ''' <summary>
        ''' The six numbered weather descriptions form a series that runs from 1 through 6. Each
        ''' getter reads the Dataservice member with the same number, so adding a seventh needs both
        ''' a member here and one there.
        ''' </summary>
        Public ReadOnly Property TT_WEATHERIMAGEDESCRIPTION1 As String
            Get
                Return Dataservice.TT_WEATHERIMAGEDESCRIPTION1
            End Get
        End Property
        Public ReadOnly Property TT_WEATHERIMAGEDESCRIPTION2 As String
            Get
                Return Dataservice.TT_WEATHERIMAGEDESCRIPTION2
            End Get
        End Property
        Public ReadOnly Property TT_WEATHERIMAGEDESCRIPTION3 As String
            Get
                Return Dataservice.TT_WEATHERIMAGEDESCRIPTION3
            End Get
        End Property
        Public ReadOnly Property TT_WEATHERIMAGEDESCRIPTION4 As String
            Get
                Return Dataservice.TT_WEATHERIMAGEDESCRIPTION4
            End Get
        End Property
        Public ReadOnly Property TT_WEATHERIMAGEDESCRIPTION5 As String
            Get
                Return Dataservice.TT_WEATHERIMAGEDESCRIPTION5
            End Get
        End Property
        Public ReadOnly Property TT_WEATHERIMAGEDESCRIPTION6 As String
            Get
                Return Dataservice.TT_WEATHERIMAGEDESCRIPTION6
            End Get
        End Property
        Public ReadOnly Property TT_WEB As String
            Get
                Return Dataservice.TT_WEB
            End Get
        End Property
        Public ReadOnly Property TT_WEBORDER As String
            Get
                Return Dataservice.TT_WEBORDER
            End Get
        End Property
        Public ReadOnly Property TT_WEBORDERSTATUS As String
            Get
                Return Dataservice.TT_WEBORDERSTATUS
            End Get
        End Property
        Public ReadOnly Property TT_WEBORDERUPDATE As String
            Get
                Return Dataservice.TT_WEBORDERUPDATE
            End Get
        End Property
        Public ReadOnly Property TT_WEBORDERUPDATEANDSENDSMS As String
            Get
                Return Dataservice.TT_WEBORDERUPDATEANDSENDSMS
            End Get
        End Property
        Public ReadOnly Property TT_WEBSTATUS As String
            Get
                Return Dataservice.TT_WEBSTATUS
            End Get
        End Property
        Public ReadOnly Property TT_WELCOME As String
            Get
                Return Dataservice.TT_WELCOME
            End Get
        End Property
        Public ReadOnly Property TT_WINDOWSNAME As String
            Get
                Return Dataservice.TT_WINDOWSNAME
            End Get
        End Property
        Public ReadOnly Property TT_WINDOWSSTARTUP As String
            Get
                Return Dataservice.TT_WINDOWSSTARTUP
            End Get
        End Property
        ''' <summary>
        ''' This is plain forwarding like the rest. The region stays roughly in alphabetical order
        ''' from TT_TO to TT_ZEROAUTH, which eases finding a key.
        ''' </summary>
        Public ReadOnly Property TT_YES As String
            Get
                Return Dataservice.TT_YES
            End Get
        End Property
        Public ReadOnly Property TT_YOUARENOWCLOCKEDOUT As String
            Get
                Return Dataservice.TT_YOUARENOWCLOCKEDOUT
            End Get
        End Property
        Public ReadOnly Property TT_YOURRESERVATION As String
            Get
                Return Dataservice.TT_YOURRESERVATION
            End Get
        End Property
        Public ReadOnly Property TT_YOURTABLE As String
            Get
                Return Dataservice.TT_YOURTABLE
            End Get
        End Property
        Public ReadOnly Property TT_YOURTABLEISREADY As String
            Get
                Return Dataservice.TT_YOURTABLEISREADY
            End Get
        End Property
        ''' <summary>
        ''' This is the last entry of the alphabetical run. Entries added for the tablet screens go
        ''' in the separate region below instead.
        ''' </summary>
        Public ReadOnly Property TT_ZEROAUTH As String
            Get
                Return Dataservice.TT_ZEROAUTH
            End Get
        End Property
#End Region '#Region "LocalizedText"

#Region "Tablet Pos"
        ''' <summary>
        ''' The tablet-specific texts use the same forwarding getter as the region above. They sit
        ''' apart because they are grouped by screen rather than by alphabet.
        ''' </summary>
        Public ReadOnly Property TT_ACCEPTORDER As String
            Get
                Return Dataservice.TT_ACCEPTORDER
            End Get
        End Property
        Public ReadOnly Property TT_REJECTORDER As String
            Get
                Return Dataservice.TT_REJECTORDER
            End Get
        End Property
        Public ReadOnly Property TT_MARKORDERREADY As String
            Get
                Return Dataservice.TT_MARKORDERREADY
            End Get
        End Property
#End Region

#Region "MVVM Messenger"

        ''' <summary>
        ''' Check for pos setting to determine if a receipt should be printed to an external printer or to the tablet's internal printer
        ''' </summary>
        Public Async Function PrintCustomerReceipt(
                      ByVal orderId As Integer,
                      Optional ByVal customerAccountSignatureSlip As Boolean = False,
                      Optional ByVal isRoomCharge As Boolean = False,
                      Optional ByVal suppressPrint As Boolean = False,
                      Optional ByVal srmDuplicate As Boolean = False,
                      Optional ByVal srmReprint As Boolean = False,
                      Optional ByVal customerAccountName As String = "",
                      Optional ByVal printExternalTrigger As Boolean = True) As Task

            ' The result depends on the startup mode. In tablet mode, the receipt is inserted
            ' through the service for the tablet receipt printer. Otherwise it goes to the
            ' external trigger, but only when printExternalTrigger is True, which is its default.
            ' For example, with IsTabletPos False and printExternalTrigger False, the method does
            ' nothing and returns.
            Try

                ' Print a customer Receipt
                If SettingsHelpers.StartupParameters.IsTabletPos Then

                    ' CInt turns the printer id into an Integer before the call. If the value
                    ' cannot be converted, the exception lands in the Catch below and no receipt
                    ' is inserted.
                    Await Dataservice.HttpClient.InsertCustomerReceipt(orderId, CInt(GetTabletReceiptPrinterId()))

                Else

                    ' This call is not awaited. It runs inline in this branch, and only exceptions
                    ' it raises before returning are caught here.
                    If printExternalTrigger Then ExternalTriggerCustomerReceipt(orderId)

                End If

            Catch ex As Exception

                ' The exception is logged and not rethrown. A caller awaiting this task cannot
                ' tell a failed print from a successful one.
                Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)

            End Try

        End Function

        ''' <summary>
        ''' Send an email through the data service and report the result as a notification message
        ''' </summary>
        Public Async Function SendEmail(ByVal messageSubject As String, ByVal messageBody As String, ByVal destinationEmail As String) As Task

            Try

                ' The end-of-day report DTO carries the message. The body goes into ReportText,
                ' and the destination string is passed unchanged as Recipients, so any splitting
                ' of several recipients is left to the service.
                Dim obj As New EmailEndOfDayReportDTO
                obj.EmailSubject = messageSubject
                obj.ReportText = messageBody
                obj.Recipients = destinationEmail

                ' A False result produces the error notification below. An exception from the call
                ' skips both notifications and is only logged in the Catch.
                Dim success = Await Dataservice.HttpClient.SendEmailEndOfDayReports(obj)

                If Not success Then

                    ' The messenger delivers this to whatever recipients have registered for
                    ' NotificationMessageInfo at that moment. If none are registered, the failure
                    ' is reported nowhere. The text is fixed and carries no detail from the
                    ' service.
                    WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                                                        .Title = "Email Error",
                                                        .Message = $"An error has occurred. Check the email settings and try again.",
                                                        .MessageType = NotificationMessageType.Error})

                Else

                    ' The success text stacks the recipient, subject and body on separate lines
                    ' joined by vbCrLf. For example, "ops", "Close" and "Totals" show as three
                    ' lines in that order.
                    WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                                                        .Title = "Email Sent Successfully",
                                                        .Message = $"{destinationEmail}{vbCrLf}{messageSubject}{vbCrLf}{messageBody}",
                                                        .MessageType = NotificationMessageType.Success})

                End If


            Catch ex As Exception

                ' Only exceptions reach here. A service reply of False was already reported above,
                ' so a thrown error gives no user-visible message.
                Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)

            End Try

        End Function

        ''' <summary>
        ''' Prints the account's statement on the tablet receipt printer, as the customer screen
        ''' prints it: a print job that the print server prints. Any failure is only logged.
        ''' </summary>
        Public Async Function PrintCustomerAccount(ByVal customerAccountId As Integer) As Task
            Try
                ' StartDate is set one year back from the local Now by DateAdd, and
                ' Previous60DaysOnly is also set. How the two limits combine is decided by the
                ' report service, not here.
                Dim report As New LormeTia.DataServiceDTOs.HouseAccountTransactionReportDTO With {
                    .CustomerAccountId = customerAccountId,
                    .StartDate = DateAdd(DateInterval.Year, -1, Now),
                    .Previous60DaysOnly = True}
                ' The report text is awaited while the print job's initializer runs, before
                ' SaveTabletServerPrintJob is called. If that report call throws, no job is saved.
                ' TimeStamp is read after the report returns. IsPrinted starts False so that the
                ' job counts as unprinted, and customer 42 gives the name "Customer Account #42".
                ' This method uses HttpClient directly, while the other helpers go through
                ' Dataservice.HttpClient.
                Await HttpClient.SaveTabletServerPrintJob(New TabletServerPrintJob With {
                    .DocumentName = "Customer Account #" & customerAccountId.ToString,
                    .IsPrinted = False,
                    .PrinterId = CInt(MiscUtilities.GetTabletReceiptPrinterId),
                    .ReportText = Await HttpClient.HouseAccountTransactionReport(report),
                    .TimeStamp = Now})
            Catch ex As Exception
                ' As in the other helpers, the failure is only logged. The awaiting caller sees a
                ' completed task, and the user gets no notification.
                SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        ''' <summary>
        ''' This handler is an Async Sub, so whoever raises it cannot await it or catch its
        ''' exceptions. The Try keeps any exception escaping the await inside this method, where it
        ''' is logged.
        ''' </summary>
        Private Async Sub _emailSMSTrigger_SendEmailEvent(ByVal emailMessageSubject As String, ByVal emailMessageBody As String, ByVal emailRecipient As String, ByVal orderId As Integer)

            Try

                ' SendEmail already catches and logs its own failures and sends the user
                ' notification. This outer Catch only covers what escapes that method.
                Await SendEmail(emailMessageSubject, emailMessageBody, emailRecipient)

            Catch ex As Exception

                Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)

            End Try

        End Sub

#End Region

    End Class

End Namespace
