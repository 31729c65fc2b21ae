' Closes out a cash drawer on one terminal and records what was counted in it. ResetCashDrawer
' stamps the drawer's open, unarchived activity rows across several tables with a reset id.
' SaveDrawerCount writes the counted amounts as DrawerCounts rows under that same reset id, then
' returns the Double produced by UpdateDrawerResetOverShortAmount. Both methods build SQL text by
' concatenating values and run each statement on its own through mAdo.
Imports SettingsHelpers
Imports PosExtensions.DatabaseAccessLayer
Imports LormeTia
Imports Microsoft.VisualBasic

Namespace Manager.DrawerReset

    Partial Public Class ManagerCashDrawers

        Public Shared Async Function ResetCashDrawer(cashDrawerId As Integer, drawerResetId As Integer, posStationId As Integer) As Task(Of Boolean)
            Try

                ' This filter is shared by most of the updates below. It matches only rows that
                ' have not been reset yet (flag 0 and id 0) and are not archived, for this drawer
                ' and terminal, so rows tied to an earlier reset are left alone.
                Dim sqlDrawerReset = " Where DrawerReset = 0 And DrawerResetId = 0 And Archived = 0 And CashDrawerId = " & cashDrawerId & " And TerminalId = " & posStationId

                ' Tickets are filtered by DrawerId rather than CashDrawerId, and only settled
                ' tickets are stamped. A ticket that is still unsettled keeps DrawerReset = 0, so
                ' it matches the next reset instead.
                Await mAdo.SqlExecuteAsync("Update Tickets Set DrawerReset = 1, DrawerResetId = " & drawerResetId & " Where Settled = 1 And DrawerReset = 0 And DrawerResetId = 0 And Archived = 0 And DrawerId = " & cashDrawerId & " And TerminalId = " & posStationId)
                Await mAdo.SqlExecuteAsync("Update CashDrops Set DrawerReset = 1, DrawerResetId = " & drawerResetId & sqlDrawerReset)
                Await mAdo.SqlExecuteAsync("Update DriverDeposits Set DrawerReset = 1, DrawerResetId = " & drawerResetId & sqlDrawerReset)
                Await mAdo.SqlExecuteAsync("Update ServerDeposits Set DrawerReset = 1, DrawerResetId = " & drawerResetId & sqlDrawerReset)
                Await mAdo.SqlExecuteAsync("Update PaidOutTransactions Set DrawerReset = 1, DrawerResetId = " & drawerResetId & sqlDrawerReset)
                Await mAdo.SqlExecuteAsync("Update Refunds Set DrawerReset = 1, DrawerResetId = " & drawerResetId & sqlDrawerReset)
                ' Transactions are stamped in two passes, type 1 and every other type. Between
                ' them the passes cover all matching transaction rows.
                Await mAdo.SqlExecuteAsync("Update Transactions Set DrawerReset = 1, DrawerResetId = " & drawerResetId & sqlDrawerReset & " And TransactionTypeId = 1") 'Cash
                Await mAdo.SqlExecuteAsync("Update Transactions Set DrawerReset = 1, DrawerResetId = " & drawerResetId & sqlDrawerReset & " And TransactionTypeId <> 1") 'Checks, Gift Certs, House Account, Other
                Await mAdo.SqlExecuteAsync("Update EndShiftLog Set DrawerReset = 1, DrawerResetId = " & drawerResetId & sqlDrawerReset)

                ' True means every update finished without an exception. On any failure the error
                ' is logged and False is returned, and statements that already ran are not undone
                ' here.
                Return True

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes one DrawerCounts row per counted item, all with Status 0. DrawerCountTypeId is 1
        ''' for currency, 2 for coin, 3 for each check and 4 for each gift certificate.
        ''' </summary>
        Public Shared Async Function SaveDrawerCount(cashDrawerResetInfo As CashDrawerResetInfo) As Task(Of Double)
            Try
                Dim cashDrawerInfo = cashDrawerResetInfo

                ' A currency or coin total of zero or less writes no row. Str formats with a
                ' period decimal whatever the culture, so 125.5 becomes " 125.5".
                If cashDrawerInfo.DrawerCountCurrency > 0 Then

                    Await mAdo.SqlExecuteAsync("Insert Into DrawerCounts (DrawerResetId, TerminalId, CashDrawerId, UserId, Status, DrawerCountTypeId, CountTotal, ReferenceNumber) " &
                                                    "Values (" & cashDrawerResetInfo.DrawerResetId.ToString() & ", " & cashDrawerResetInfo.PosStationId.ToString() & ", " & cashDrawerInfo.CashDrawerId.ToString() & ", " & cashDrawerResetInfo.UserId.ToString() & ", " &
                                                                 "0, 1, " & Str(cashDrawerInfo.DrawerCountCurrency) & ", " &
                                                                 "0)")
                End If

                If cashDrawerInfo.DrawerCountCoin > 0 Then

                    Await mAdo.SqlExecuteAsync("Insert Into DrawerCounts (DrawerResetId, TerminalId, CashDrawerId, UserId, Status, DrawerCountTypeId, CountTotal, ReferenceNumber) " &
                                                    "Values (" & cashDrawerResetInfo.DrawerResetId.ToString() & ", " & cashDrawerResetInfo.PosStationId.ToString() & ", " & cashDrawerInfo.CashDrawerId.ToString() & ", " & cashDrawerResetInfo.UserId.ToString() & ", " &
                                                                 "0, 2, " & Str(cashDrawerInfo.DrawerCountCoin) & ", " &
                                                                 "0)")
                End If

                ' Both lists must be non-null, because Count on Nothing throws, and that exception
                ' is logged and rethrown below.
                If cashDrawerInfo.DrawerCountChecks.Count > 0 Then

                    For Each drawerCountChecks In cashDrawerInfo.DrawerCountChecks

                        ' Every check gets its own row, even one with a zero amount. A reference
                        ' that is not numeric is stored as 0, so "A12" becomes 0 while "1045"
                        ' stays 1045.
                        Await mAdo.SqlExecuteAsync("Insert Into DrawerCounts (DrawerResetId, TerminalId, CashDrawerId, UserId, Status, DrawerCountTypeId, CountTotal, ReferenceNumber) " &
                                                        "Values (" & cashDrawerResetInfo.DrawerResetId.ToString() & ", " & cashDrawerResetInfo.PosStationId.ToString() & ", " & cashDrawerInfo.CashDrawerId.ToString() & ", " & cashDrawerResetInfo.UserId.ToString() & ", " &
                                                                     "0, 3, " & Str(drawerCountChecks.Amount) & ", " &
                                                                     If(IsNumeric(drawerCountChecks.ReferenceNumber), drawerCountChecks.ReferenceNumber.ToString(), "0") & ")")
                    Next
                End If

                If cashDrawerInfo.DrawerCountGiftCertificates.Count > 0 Then

                    ' Gift certificates follow the same rules as checks: one row each, and a
                    ' non-numeric reference is stored as 0.
                    For Each gift In cashDrawerInfo.DrawerCountGiftCertificates
                        Await mAdo.SqlExecuteAsync("Insert Into DrawerCounts (DrawerResetId, TerminalId, CashDrawerId, UserId, Status, DrawerCountTypeId, CountTotal, ReferenceNumber) " &
                                                        "Values (" & cashDrawerResetInfo.DrawerResetId.ToString() & ", " & cashDrawerResetInfo.PosStationId.ToString() & ", " & cashDrawerInfo.CashDrawerId.ToString() & ", " & cashDrawerResetInfo.UserId.ToString() & ", " &
                                                                     "0, 4, " & Str(gift.Amount) & ", " &
                                                                     If(IsNumeric(gift.ReferenceNumber), gift.ReferenceNumber.ToString(), "0") & ")")
                    Next

                End If

                cashDrawerInfo = Nothing

                ' This runs only after every count row has been inserted, so the returned figure
                ' comes after all the counts are written. The reset id is passed separately
                ' alongside the info object.
                Return Await UpdateDrawerResetOverShortAmount(cashDrawerResetInfo, cashDrawerResetInfo.DrawerResetId)

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                ' A failure is logged and passed on to the caller, so it is not mistaken for a balanced drawer.
                Throw
            End Try
        End Function

    End Class

End Namespace
