' Closes a business day. It uploads the sales mix when enabled, then marks finished rows in many
' tables as archived using fixed SQL updates. When startup reports call-center mode, most of the
' table-by-table archiving is skipped and every ticket and transaction is archived outright. It
' then inserts a BusinessDayLog row holding the report text, calls EndOfDayPreAuth, and reads back
' the latest log id. That id is stamped into pending drawer resets and appended to the report
' before the report is saved and, outside call-center mode, inventory is totalled. The steps run
' strictly in order, and any exception ends the run with a result of 0.
Imports System.Threading.Tasks
Imports LormeTia
#If NETFX_CORE Then
Imports Windows.Storage
#Else
#End If
Imports Newtonsoft.Json
Imports PosExtensions.WelsanexApi.ApiModels
Imports SettingsHelpers

Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay


    ''' <summary>
    ''' Returns the log id read after the insert; when any step outside the inner Try throws, the
    ''' error is logged and 0 is returned.
    ''' </summary>
    Public Shared Async Function RunEndOfDay(ByVal endOfDay As EndOfDayInfo, ByVal accessToken As String, ByVal baseUrl As String) As Task(Of Integer)
        Try

            Dim LogId As Integer = 0
            Dim sql As String
            If (StartupParameters.IsCallCenter()) Then
            Else

                Dim NeedsUpload As Boolean = Await PosExtensions.Utilities.MiscUtilities.GetBool("CogsWellEnabled", False)
                ' The upload also runs whenever a debugger is attached, even if the
                ' CogsWellEnabled setting is off or missing.
                If (NeedsUpload Or Debugger.IsAttached) Then
                    Await CogsWell.UploadSalesMix(accessToken, baseUrl, 0)
                End If


                'Refunds
                sql = "Update Refunds Set Archived = 1 Where (DrawerReset <>0 And Archived <> 1) or (PaymentTypeId <> 1 And Archived <> 1) Or (Void <> 0 And Archived <> 1 )"
                ' A refund is archived if its drawer was reset, its payment type is not 1, or it
                ' is void; rows already archived are skipped.
                Await mAdo.SqlExecuteAsync(sql)


                'Deliveries
                sql = "Update Deliveries Set Archived = 1 From Deliveries INNER JOIN Tickets On Deliveries.TicketId = Tickets.TicketId Where (Tickets.DeliveryStatus = 2)"
                ' Only deliveries whose ticket has DeliveryStatus 2 are archived here; outside
                ' call-center mode, a later update archives every remaining delivery.
                Await mAdo.SqlExecuteAsync(sql)


                'PMSTransactions
                sql = "Update PMSTransactions Set Archived = 1 Where (Archived = 0) Or (Void <> 0 And Archived <> 1 )"
                Await mAdo.SqlExecuteAsync(sql)


                'Update room charges
                sql = "Update RoomCharges Set Archived = 1 Where (Archived = 0) Or (Void <> 0 And Archived <> 1 )"
                Await mAdo.SqlExecuteAsync(sql)

                'Paid Outs
                sql = "Update PaidOutTransactions Set Archived = 1 Where (DrawerReset <>0) Or (Void <> 0 )"
                Await mAdo.SqlExecuteAsync(sql)


                'Server Deposits
                sql = "Update ServerDeposits Set Archived = 1 Where (DrawerReset <>0) Or (Void <> 0 )"
                Await mAdo.SqlExecuteAsync(sql)


                'Driver Deposits
                sql = "Update DriverDeposits Set EndShift = 1, Archived = 1 Where (DrawerReset <>0) Or (Void <> 0 )"
                Await mAdo.SqlExecuteAsync(sql)


                'Update Table Status Changes
                sql = "Update TableStatusEvents Set Archived = 1"
                ' There is no Where clause, so every table status event is archived.
                Await mAdo.SqlExecuteAsync(sql)


                'Shift Times
                sql = "Update TimeSheet Set Archived = 1 Where ShiftEnd Is Not Null"
                ' Shifts with no ShiftEnd stay unarchived, so staff still clocked in carry over to
                ' the next day.
                Await mAdo.SqlExecuteAsync(sql)


                'Update InventoryUsage
                sql = "Update InventoryUsage Set Archived = 1"
                Await mAdo.SqlExecuteAsync(sql)

                'Update Permission Override Log
                sql = "Update PermissionOverridesLog Set Archived = 1"
                Await mAdo.SqlExecuteAsync(sql)

            End If

            If Not StartupParameters.IsCallCenter() Then     'Remove Tickets for Non Call center
                ' Open tickets that are neither settled nor void stay active.
                sql = "Update Tickets Set Archived = 1 Where (Settled<>0 Or Void<>0) And (Archived <> 1)"
                Await mAdo.SqlExecuteAsync(sql)

                ' Transactions of any type other than 1 are archived unconditionally; type 1 rows
                ' are archived only after a drawer reset or a void.
                sql = "Update Transactions Set Archived = 1 Where (TransactionTypeId <> 1)  Or (DrawerReset <> 0 And Archived <> 1) Or (Void <> 0 And Archived <> 1)"
                Await mAdo.SqlExecuteAsync(sql)

            Else 'Archive all tickets for mobile
                ' In call-center mode every ticket is archived, whatever its state.
                sql = "Update Tickets Set Archived = 1 Where Archived <> 1"
                Await mAdo.SqlExecuteAsync(sql)

                sql = "Update Transactions Set Archived = 1 Where Archived = 0"
                Await mAdo.SqlExecuteAsync(sql)

            End If

            If Not StartupParameters.IsCallCenter() Then
                sql = "Update CashDrops Set Archived = 1 Where (DrawerReset <> 0) And (Archived <> 1)"
                Await mAdo.SqlExecuteAsync(sql)

                sql = "Update Deliveries Set Archived = 1 Where Archived <> 1"
                Await mAdo.SqlExecuteAsync(sql)

            End If


            ' Single quotes are doubled so the report text can sit inside the SQL string literal.
            Dim EndReport As String = Replace(endOfDay.EndOfDayReport, "'", "''")
            sql = "Insert Into BusinessDayLog (UserId, TextReport, HistoricalNotes) Values (" & endOfDay.ManagerID & ", '" & EndReport & "', '')"
            Await mAdo.SqlExecuteAsync(sql)

            sql = "Update CreditCardTransactions Set Archived = 1 Where Archived <> 1"
            Await mAdo.SqlExecuteAsync(sql)

            If StartupParameters.IsCallCenter() Then
                ' Copies each row's Id into LogId across the whole BusinessDayLog table.
                sql = "Update BusinessDayLog Set LogId = Id"
                Await mAdo.SqlExecuteAsync(sql)

            End If

            If Not StartupParameters.IsCallCenter() Then
                sql = "Update GiftCardServerLog Set Archived = 1 Where Archived <> 1"
                Await mAdo.SqlExecuteAsync(sql)

                sql = "Update EndShiftLog Set Archived = 1 Where Archived <> 1"
                Await mAdo.SqlExecuteAsync(sql)

                sql = "Update EventPricing Set Disable = 1 Where (SpecialType = 0) And (DisableAtEndOfDay <> 0)"
                Await mAdo.SqlExecuteAsync(sql)

            End If


            Await EndOfDayPreAuth()

            ' Read after the BusinessDayLog insert so that it reflects the row written for this
            ' day.
            LogId = Await LastEndOfDayLogId()
            endOfDay.EndOfDayID = LogId

            ' The footer line is centered to a 40-character report width.
            endOfDay.EndOfDayReport = endOfDay.EndOfDayReport & MiniReportFormat.CenterLineRpt("END OF DAY LOG ID " & LogId & System.Environment.NewLine, 40)
            ' A failure here is only logged, so the report is still saved and the id is still
            ' returned.
            Try
                ' Only drawer resets not yet linked to a day, with BusinessDayLogId 0, receive
                ' this id and the footer line.
                sql = "Update DrawerResetLog Set BusinessDayLogId = " & LogId & ", TextReport = [TextReport] + '" & MiniReportFormat.CenterLineRpt("END OF DAY LOG ID " & LogId & System.Environment.NewLine, 40) & "' Where BusinessDayLogId = 0"
                Await mAdo.SqlExecuteAsync(sql)

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

            ' Saved after the footer is appended, so the stored report carries the log id.
            Await SaveEndOfDayReport(endOfDay)

            If Not StartupParameters.IsCallCenter() Then
                Await EndOfDayInventoryTotals(LogId)
            End If

            Return LogId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function


End Class
End Namespace
