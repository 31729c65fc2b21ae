' Builds the end-of-shift text report for one cash drawer on one POS station, then packages it
' with totals into a CashDrawerResetInfo. The report is built by adding a header, the start amount
' and then each section routine's text in a fixed order, awaiting each one in turn. Three flags
' decide whether the non-cash, voided and detailed transaction sections appear. After the text is
' built, further awaited calls fill the result's totals. A private helper counts the drawer's
' transactions that are still pending (not archived, not reset, not voided) for one drawer and
' terminal.
Imports System.Data.SqlClient
Imports LormeTia
Imports SettingsHelpers

Namespace Manager.DrawerReset
Partial Public Class ManagerCashDrawers

#Region "Cash Drawer Report"

    ''' <summary>
    ''' Any exception thrown by a section or total call is logged, and the caller gets Nothing
    ''' instead of a partial report, so callers must check for Nothing.
    ''' </summary>
    Public Shared Async Function CashDrawerResetSummary(cashDrawerId As Integer,
                                                           vatTax As Boolean,
                                                           posStationText As String,
                                                           startAmountText As String,
                                                           drawerText As String,
                                                           drawerReportText As String,
                                                           drawerStartText As String,
                                                           miniReportHeaderText As MiniReportHeaderText,
                                                           posStationId As Integer,
                                                           startAmount As Double,
                                                           cashDrawerReportTransactions As Boolean,
                                                           cashDrawerReportNonCashTransactions As Boolean,
                                                           cashDrawerReportVoidedTransactions As Boolean) As Task(Of CashDrawerResetInfo)

        '***** Track Totals *****

        Try

            '*********************************************
            '************* Cash Drawer Report ************
            '*********************************************
            Dim cashDrawerReport As String = String.Empty

            ' Report Header
            cashDrawerReport += MiniReportFormat.MiniReportHeader(miniReportHeaderText, drawerReportText, posStationText & " " & posStationId & "  -  " & drawerText & " " & cashDrawerId)

            '*********************************************
            ' Transactions Summary
            '*********************************************

            ' Cash Drawer Start Amount
            cashDrawerReport += DrawerStartAmountReport(cashDrawerId, drawerStartText, startAmount)


            '*********************************************
            ' Transaction Sections
            '*********************************************
            ' Transaction Sections Header
            Dim cashDrawerReportSections As String

            ' Transaction Amounts Summary
            cashDrawerReportSections = cashDrawerReport & Await DrawerTransactionsSummaryReport(cashDrawerId, posStationId, True)
            ' Going through the temporary variable and assigning back just appends the section, so
            ' each section follows the one before it in the report.
            cashDrawerReport = cashDrawerReportSections

            ' Non Cash Transactions Summary
            If cashDrawerReportNonCashTransactions Then
                ' The same summary routine runs again with False, adding the non-cash summary only
                ' when that flag is set.
                cashDrawerReportSections = cashDrawerReport & Await DrawerTransactionsSummaryReport(cashDrawerId, posStationId, False)
                cashDrawerReport = cashDrawerReportSections
            End If

            ' Void Transaction Amounts Summary
            If cashDrawerReportVoidedTransactions Then
                ' Voided amounts are shown only when requested. This section always comes after
                ' the summaries and before the detailed transaction list.
                cashDrawerReportSections = cashDrawerReport & Await DrawerTransactionVoidsReport(cashDrawerId, posStationId)
                cashDrawerReport = cashDrawerReportSections
            End If

            ' Cash Drawer Transactions
            If cashDrawerReportTransactions Then
                ' The per-transaction listing is optional and comes before the non-transactional
                ' deposit, drop and payout sections.
                cashDrawerReportSections = cashDrawerReport & Await DrawerTransactionsDetailReport(cashDrawerId, posStationId)
                cashDrawerReport = cashDrawerReportSections
            End If

            '*********************************************
            ' Non Transactional Amounts Summary
            '*********************************************

            ' Server Deposits
            cashDrawerReportSections = cashDrawerReport & Await DrawerServerDepositsReport(cashDrawerId, posStationId)
            ' The deposit, offset, cash drop and payout sections below are always included,
            ' whatever the flags are.
            cashDrawerReport = cashDrawerReportSections

            ' Driver Deposits
            cashDrawerReportSections = cashDrawerReport & Await DrawerDriverDepositsReport(cashDrawerId, posStationId)
            cashDrawerReport = cashDrawerReportSections

            ' Deposits Offset Drawer
            cashDrawerReportSections = cashDrawerReport & Await DrawerDepositsOffsetReport(cashDrawerId, posStationId)
            cashDrawerReport = cashDrawerReportSections

            ' Cash Drops
            cashDrawerReportSections = cashDrawerReport & Await DrawerCashDropsReport(cashDrawerId, posStationId)
            cashDrawerReport = cashDrawerReportSections

            ' Payouts
            cashDrawerReportSections = cashDrawerReport & Await DrawerPayoutsReport(cashDrawerId, posStationId)
            cashDrawerReport = cashDrawerReportSections

            '*********************************************
            ' Find Money In Drawer
            ' Report Section
            '*********************************************
            ' Get Total
            cashDrawerReportSections = cashDrawerReport & Await TotalCashInDrawerReport(cashDrawerId, posStationId, startAmount)
            ' The cash-in-drawer section is added last and gets the same startAmount that
            ' CashInDrawerTotal receives below.
            cashDrawerReport = cashDrawerReportSections

            ' Return Cash Drawer Reset Info
            Dim cashDrawerReset As New CashDrawerResetInfo
            ' Each total is awaited one after another. A failure in any of them sends control to
            ' the Catch, which drops the finished report text as well.
            With cashDrawerReset
                .CashDrawerId = cashDrawerId
                .LastReset = Await LastDrawerReset(cashDrawerId, posStationId)
            End With
            With cashDrawerReset
                ' Only vatTax is passed here, so this total is not narrowed to this drawer or
                ' station by its arguments. The same is true of SettledOrdersTotal below.
                .OpenOrdersTotal = Await OpenOrdersTotal(vatTax)
            End With
            With cashDrawerReset
                .StartAmount = startAmount
                ' For example, drawerText "Drawer", id 3 and startAmountText "Start" give "Drawer
                ' 3 Start".
                .DrawerStartAmountHeaderText = drawerText & " " & cashDrawerId & " " & startAmountText
                .CashDrawerReport = cashDrawerReport
            End With
            With cashDrawerReset
                .CashInDrawer = Await CashInDrawerTotal(cashDrawerId, posStationId, startAmount)
            End With
            With cashDrawerReset
                .SettleOrdersTotal = Await SettledOrdersTotal(vatTax)
            End With
            With cashDrawerReset
                .CashDrawerTransactionsTotal = Await TransactionsTotal(cashDrawerId, vatTax, posStationId)
                ' This uses a single-spaced " - " separator, for example "Station 2 - Drawer 3".
                ' The report header above builds the same text with "  -  ".
                .SubHeader = posStationText & " " & posStationId & " - " & drawerText & " " & cashDrawerId
            End With

            Return cashDrawerReset
        Catch ex As Exception

            ' Errors are logged and then swallowed, so the only failure signal is the Nothing
            ' returned below.
            ErrorLog.WriteErrorLog(ex)

            Return Nothing
        End Try

    End Function

#End Region

#Region "Transactions Count"

    ' Transaction Count
    Private Shared Async Function DrawerTransactionsCount(cashDrawerId As Integer,
                                                          posStationId As Integer) As Task(Of Integer)

        ' Stays 0 and is returned from the Catch, so a query failure looks the same as a drawer
        ' with no transactions.
        Dim count As Integer = 0

        Try

            ' Sql Loaded
            Dim sql As String

            ' Set Total Cash Drawer Transactions
            Dim cdTotalTransactions As Double = 0.0

            ' Initialize
            Dim ReadCashDrawer As SqlDataReader

            ' Command
            Dim cmd As SqlCommand

            '*****************************************************
            ' Count Of Transactions
            '*****************************************************
            sql = "SELECT Count(Transactions.TransactionId) AS CountOfTxID "
            ' The inner join counts only transactions whose TransactionTypeId has a matching
            ' TransactionTypes row.
            sql += "FROM TransactionTypes INNER JOIN Transactions ON TransactionTypes.TransactionTypeId = Transactions.TransactionTypeId "
            ' Counts only live rows: not archived, not yet included in a drawer reset, and not
            ' voided. DrawerReset is not qualified by a table name.
            sql += "Where ( ((Transactions.Archived) = 0) And ((DrawerReset) = 0) And ((Transactions.Void) = 0) "
            sql += "And ((Transactions.CashDrawerId) = @CashDrawerId) "
            sql += "And ((Transactions.TerminalId) = @TerminalId))"

            ' Open Connection To The Database
            Using conn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                conn.Open()

                ' Initialize Command
                cmd = New SqlClient.SqlCommand(sql, conn)
                ' Parameters carry the ids, so no values are joined into the SQL text. TerminalId
                ' is bound to posStationId.
                cmd.Parameters.AddWithValue("@CashDrawerId", cashDrawerId)
                cmd.Parameters.AddWithValue("@TerminalId", posStationId)

                ' Get Transaction Count
                ReadCashDrawer = Await cmd.ExecuteReaderAsync()
                While Await ReadCashDrawer.ReadAsync
                    ' COUNT with no GROUP BY returns exactly one row, so the loop runs once. The
                    ' value is stored as a Double and turned into an Integer on return.
                    cdTotalTransactions = ReadCashDrawer.Item("CountOfTxID")
                End While

                ' The command and reader are released before the connection closes. Disposing the
                ' connection again is redundant, because End Using also disposes it.
                cmd.Dispose()
                ReadCashDrawer.Close()

                ' Close Connection To The Database
                conn.Close()
                conn.Dispose()
            End Using

            ' CInt rounds the Double count back to an Integer. A whole-number count stays the
            ' same, for example 12.0 becomes 12.
            Return CInt(cdTotalTransactions)

        Catch ex As Exception

            ' Failures are logged and not rethrown, so callers never see the exception from this
            ' query.
            ErrorLog.WriteErrorLog(ex)

            Return count
        End Try

    End Function

#End Region

End Class
End Namespace
