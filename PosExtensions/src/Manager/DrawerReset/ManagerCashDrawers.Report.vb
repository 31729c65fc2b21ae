' Builds text sections of a cash drawer reset report and stores per-drawer start amounts in the
' registry. Start amounts and a visibility flag live under the "Peripherals\CashDrawers" registry
' key, and the drawer id is appended to the value name so each drawer keeps its own amount. Each
' report helper returns one section built from vbCr-separated lines and closed by a dashed line.
' The two query sections list only rows that are not archived and not yet drawer-reset for the
' given drawer and terminal. Every method catches and logs exceptions, and the functions return a
' fallback value instead of throwing.
Imports System.Data.SqlClient
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.Utilities

Namespace Manager.DrawerReset

    Partial Public Class ManagerCashDrawers
        ''' <summary>
        ''' Reads the value named "DrawerStartAmount" plus the id, so drawer 3 reads
        ''' "DrawerStartAmount3". A value that is missing or not numeric gives 100, while an
        ''' exception gives 0.
        ''' </summary>
        Public Shared Function DrawerStartAmount(ByVal cashDrawerId As Integer) As Double
            Try
                ' The IsNumeric test comes before CDbl, so a non-numeric value falls back to 100
                ' instead of failing the conversion.
                Return CDbl(If(IsNumeric(RegistryHelpers.RegRead("Peripherals\CashDrawers", "DrawerStartAmount" & cashDrawerId.ToString)), RegistryHelpers.RegRead("Peripherals\CashDrawers", "DrawerStartAmount" & cashDrawerId.ToString), 100))
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Only the exact stored string "1" counts as visible, but a failed read returns True.
        ''' </summary>
        Public Shared Function DrawerStartAmountVisibility() As Boolean
            Try
                Return RegistryHelpers.RegRead("Peripherals\CashDrawers", "DrawerStartAmountVisibility") = "1"
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return True
            End Try
        End Function

        ''' <summary>
        ''' Output is a line break, then the label indented three spaces with the currency-formatted
        ''' amount laid out by ExpandLineRpt, then a line break and a dashed separator.
        ''' </summary>
        Private Shared Function DrawerStartAmountReport(ByVal cashDrawerId As Integer, ByVal drawerStartText As String, ByVal drawerStartAmount As Double) As String
            Try
                Return vbCr & MiniReportFormat.ExpandLineRpt("   " & drawerStartText, FormatCurrency(drawerStartAmount)) & vbCr &
                   MiniReportFormat.DashedLineRpt()
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

        Public Shared Sub SaveDrawerStartAmount(ByVal activeCashDrawerInfo As CashDrawerResetInfo, ByVal startAmount As Double)
            Try
                ' Writes the amount as text under the same value name that DrawerStartAmount
                ' reads, so a saved 150 is read back as 150 for that drawer.
                RegistryHelpers.RegWrite("Peripherals\CashDrawers", "DrawerStartAmount" & CStr(activeCashDrawerInfo.CashDrawerId), CStr(startAmount))
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        Public Shared Sub SaveDrawerStartAmountVisibility(ByVal isVisible As Boolean)
            Try
                ' In VB, CInt(True) is -1, so Math.Abs turns it into 1 and False stays 0. This
                ' matches the "1" comparison in DrawerStartAmountVisibility.
                RegistryHelpers.RegWrite("Peripherals\CashDrawers", "DrawerStartAmountVisibility", CStr(Math.Abs(CInt(isVisible))))
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Lists the cash paid out of one drawer on one terminal, with reason, vendor and amount
        ''' for each payout.
        ''' </summary>
        Private Shared Async Function DrawerPayoutsReport(ByVal cashDrawerId As Integer, ByVal posStationId As Integer) As Task(Of String)
            Try
                Dim drawerPayoutsReportStr As String = String.Empty
                Dim sQuery As String = "SELECT PaidOutTransactions.PaidOutId, PaidOutVendors.PaidOutVendor, PaidOutReasons.PaidOutReason, PaidOutTransactions.Notes, "
                sQuery &= "PaidOutTransactions.PaidOutAmount, PaidOutTransactions.CashDrawerId FROM (PaidOutReasons INNER JOIN PaidOutTransactions ON PaidOutReasons.PaidOutReasonId = "
                sQuery &= "PaidOutTransactions.PaidOutReasonId) INNER JOIN PaidOutVendors ON PaidOutTransactions.PaidOutVendorId = PaidOutVendors.PaidOutVendorId "
                ' Voided payouts are excluded along with archived and already-reset ones, so the
                ' list holds only payouts still counted in the current drawer period.
                sQuery &= "WHERE (((PaidOutTransactions.Archived)=0) AND ((PaidOutTransactions.Void)=0) AND ((PaidOutTransactions.DrawerReset)=0) AND "
                sQuery &= "((PaidOutTransactions.TerminalId)= @TerminalId) AND ((PaidOutTransactions.CashDrawerId)=@CashDrawerId));"
                Using dbConnection As New SqlConnection(ConnectionString.ConnString(False))
                    dbConnection.Open()
                    Dim dbCommand As SqlCommand = New SqlCommand(sQuery, dbConnection)
                    dbCommand.Parameters.AddWithValue("@TerminalId", posStationId)
                    dbCommand.Parameters.AddWithValue("@CashDrawerId", cashDrawerId)
                    Using sqlReader As SqlDataReader = Await dbCommand.ExecuteReaderAsync()
                        ' The heading and separator are added only when rows exist, so a drawer
                        ' with no payouts yields an empty string and adds nothing to the report.
                        If sqlReader.HasRows Then
                            drawerPayoutsReportStr &= vbCr & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(
                               Enums.eScreenID.GenericWords, "CASH PAYOUTS") & " (-)", 40) & vbCr
                            While Await sqlReader.ReadAsync()
                                ' The reason is cut to 12 characters and the vendor to 10 to keep
                                ' the label short. For example, a 15-character reason keeps only
                                ' its first 12 characters, and the vendor follows it in
                                ' parentheses.
                                drawerPayoutsReportStr &= MiniReportFormat.ExpandLineRpt("   " & Left(CStr(sqlReader("PaidOutReason")), 12) & "(" & Left(CStr(sqlReader("PaidOutVendor")), 10) & ")",
                                    FormatCurrency(sqlReader("PaidOutAmount"))) & vbCr
                            End While
                            drawerPayoutsReportStr &= MiniReportFormat.DashedLineRpt()
                        End If
                        dbCommand.Dispose()
                        sqlReader.Close()
                        dbConnection.Close()
                        dbConnection.Dispose()
                        Return drawerPayoutsReportStr
                    End Using
                End Using
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

        ' Returns Server Deposits Report Section.
        Private Shared Async Function DrawerServerDepositsReport(ByVal cashDrawerId As Integer, ByVal posStationId As Integer) As Task(Of String)
            Try
                Dim drawerServerDepositReportStr As String = String.Empty
                ' Unlike payouts, there is no void filter here, so every unarchived, unreset
                ' deposit for the drawer and terminal is listed.
                Dim sQuery As String = "SELECT Amount, UserId FROM ServerDeposits Where (((Archived) = 0) And ((DrawerReset) = 0) And  "
                sQuery &= "((CashDrawerId) = @CashDrawerId) And ((TerminalId) = @TerminalId)) "
                Using dbConnection As New SqlConnection(ConnectionString.ConnString(False))
                    dbConnection.Open()
                    Dim dbCommand As SqlCommand = New SqlCommand(sQuery, dbConnection)
                    dbCommand.Parameters.AddWithValue("@CashDrawerId", cashDrawerId)
                    dbCommand.Parameters.AddWithValue("@TerminalId", posStationId)
                    Using sqlReader As SqlDataReader = Await dbCommand.ExecuteReaderAsync()
                        If sqlReader.HasRows Then
                            ' The heading is a fixed English string and is not passed through the
                            ' translations used for the payouts heading.
                            drawerServerDepositReportStr &= vbCr & MiniReportFormat.CenterLineRpt("SERVER DEPOSITS (+)", 40) & vbCr
                            While Await sqlReader.ReadAsync
                                ' Each row awaits a separate user-name lookup, so the time taken
                                ' grows with the number of deposits.
                                drawerServerDepositReportStr &= MiniReportFormat.ExpandLineRpt("   " & Await MiscUtilities.UserFirstLastInitial(CInt(sqlReader("UserId"))), FormatCurrency(sqlReader("Amount"))) & vbCr
                            End While
                            ' A line break follows the dashed line here, which the payouts section
                            ' does not add, so the next section starts on a new line.
                            drawerServerDepositReportStr &= MiniReportFormat.DashedLineRpt() & vbCr
                        End If
                        dbCommand.Dispose()
                        sqlReader.Close()
                        dbConnection.Close()
                        dbConnection.Dispose()
                        Return drawerServerDepositReportStr
                    End Using
                End Using
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

    End Class

End Namespace
