' Records cash drawer resets in the DrawerResetLog table and builds figures and text for drawer
' reports: ticket totals and a cash drops section. InsertDrawerResetLogEntry inserts a row, reads
' back the newest id for that terminal and drawer, then rewrites the row's report text so it
' includes that id. The two total functions sum ticket amounts and can leave out the tax columns.
' Each method opens its own connection, and on any exception it logs the error and returns 0 or an
' empty string.
Imports Welsanex = LormeTia

Namespace Manager.DrawerReset
Partial Public Class ManagerCashDrawers
    ''' <summary>
    ''' Returns the new DrawerResetId, or 0 on failure. The steps must run in order (insert, read
    ''' back the id, update the text) because the id only exists after the insert and the stored
    ''' report must show it.
    ''' </summary>
    Public Shared Async Function InsertDrawerResetLogEntry(cashDrawerResetInfo As Welsanex.CashDrawerResetInfo) As Task(Of Integer)
        Try


            ' Stays 0 if the read-back finds no row.
            Dim resetId = 0

            Dim sql As String =
                "Insert Into DrawerResetLog (TerminalId, CashDrawerId, CashInDrawer, TicketCount, UserId, TextReport, BusinessDayLogId) "

            ' Str always uses a period as the decimal separator and puts a leading space before
            ' positive numbers, so 12.5 becomes " 12.5" whatever the culture.
            sql &= "Values (" & cashDrawerResetInfo.PosStationId & ", " & cashDrawerResetInfo.CashDrawerId & "," & Microsoft.VisualBasic.Conversion.Str(cashDrawerResetInfo.CashInDrawer)

            ' The insert goes on in s2, which leaves sql free to be reused for the select.
            Dim s2 As String = sql

            Dim ticketsCount As Integer = Await DrawerTransactionsCount(cashDrawerResetInfo.CashDrawerId,
                                                                 cashDrawerResetInfo.PosStationId)

            ' A null report is stored as empty text. Single quotes are doubled so the text stays
            ' inside the SQL literal, so "Joe's" becomes "Joe''s". BusinessDayLogId is written as
            ' 0.
            s2 &= "," & ticketsCount & "," & cashDrawerResetInfo.UserId & ", '" & If(cashDrawerResetInfo.CashDrawerReport, String.Empty).Replace("'", "''") &
                "', 0)"

            Await mAdo.SqlExecuteAsync(s2)

            ' Takes the highest DrawerResetId for this terminal and drawer pair, which is treated
            ' as the row just inserted.
            sql =
                "Select Top 1 DrawerResetId From DrawerResetLog Where TerminalId = " & cashDrawerResetInfo.PosStationId

            sql &= " And CashDrawerId = " & cashDrawerResetInfo.CashDrawerId.ToString() & " Order By DrawerResetId Desc"

            Using Cn As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                Cn.Open()
                Using Cmd As New SqlClient.SqlCommand(sql, Cn)
                    Using Dr As SqlClient.SqlDataReader = Await Cmd.ExecuteReaderAsync()
                        ' Top 1 means this loop runs at most once.
                        While Await Dr.ReadAsync()
                            resetId = PosExtensions.Common.DbHelpers.IntOrDefault(Dr("DrawerResetId"), 0)
                        End While
                        Cmd.Dispose()
                        Dr.Close()
                        Cn.Close()
                        Cn.Dispose()
                    End Using
                End Using
            End Using

            ' Adds two carriage returns and then the id centered in 40 columns, for example
            ' "DRAWER RESET ID  57".
            Dim reportText As String = cashDrawerResetInfo.CashDrawerReport & vbCr &
                                    vbCr & MiniReportFormat.CenterLineRpt("DRAWER RESET ID  " & resetId, 40) & vbCr

            sql = "Update DrawerResetLog Set TextReport = '" & reportText.Replace("'", "''") & "' Where DrawerResetId = " & resetId

            Await mAdo.SqlExecuteAsync(sql)

            Return resetId
        Catch ex As Exception

            SettingsHelpers.ErrorLog.WriteErrorLog(ex)

            ' Callers see 0 both for a failure and for a reset whose id could not be read.
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Sums the totals of every unsettled, non-void ticket across all drawers. When vatTax is true,
    ''' Tax1 to Tax3 are left out of the sum.
    ''' </summary>
    Public Shared Async Function OpenOrdersTotal(vatTax As Boolean) As Task(Of Double)

        Try


            Dim ticketsTotal As Double = 0

            Dim sqlString As String =
                "Select Sum(Subtotal-Discount+DeliveryCharge+SurchargeAmount+GratuityAmount+Tax1+Tax2+Tax3) As TicketsTotal "

            sqlString &= "From Tickets Where Settled = 0 And Void = 0"

            If vatTax Then
                ' This replace only works if the text exactly matches the fragment in the select
                ' above, so any edit to the select must keep that fragment as it is.
                sqlString = sqlString.Replace("+Tax1+Tax2+Tax3", String.Empty)
            End If

            Using cn As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlClient.SqlCommand(sqlString, cn)
                    Using dr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync()
                        While Await dr.ReadAsync()
                            ' SUM returns NULL when no ticket matches, so 0 is passed as the
                            ' fallback.
                            ticketsTotal = PosExtensions.Common.DbHelpers.DoubleOrDefault(dr("TicketsTotal"), 0)
                        End While
                        cmd.Dispose()
                        dr.Close()
                        cn.Close()
                        cn.Dispose()
                    End Using
                End Using
            End Using

            Return ticketsTotal
        Catch ex As Exception

            SettingsHelpers.ErrorLog.WriteErrorLog(ex)

            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Works like OpenOrdersTotal but covers settled tickets of a single drawer. The Double id goes
    ''' through ToString, so 3.0 becomes "3".
    ''' </summary>
    Public Shared Async Function SettledTransactions(cashDrawerId As Double, vatTax As Boolean) As Task(Of Double)

        Try


            Dim ticketsTotal As Double = 0

            Dim sqlString As String =
                "Select Sum(Subtotal-Discount+DeliveryCharge+SurchargeAmount+GratuityAmount+Tax1+Tax2+Tax3) As TicketsTotal "

            sqlString &= "From Tickets Where Settled <> 0 And Void = 0 And DrawerId = " & cashDrawerId.ToString()

            If vatTax Then
                sqlString = sqlString.Replace("+Tax1+Tax2+Tax3", String.Empty)
            End If

            Using cn As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlClient.SqlCommand(sqlString, cn)
                    Using dr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync()
                        While Await dr.ReadAsync()
                            ticketsTotal = PosExtensions.Common.DbHelpers.DoubleOrDefault(dr("TicketsTotal"), 0)
                        End While
                        cmd.Dispose()
                        dr.Close()
                        cn.Close()
                        cn.Dispose()
                    End Using
                End Using
            End Using

            Return ticketsTotal
        Catch ex As Exception

            SettingsHelpers.ErrorLog.WriteErrorLog(ex)

            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Builds the cash drops section for drops on this drawer and terminal that are not archived
    ''' and not yet reset. Returns an empty string when there are none.
    ''' </summary>
    Private Shared Async Function DrawerCashDropsReport(cashDrawerId As Integer, posStationId As Integer) As Task(Of String)

        Try


            Dim outMessage As String = String.Empty

            Dim sql As String =
                "SELECT Amount, UserId FROM CashDrops Where (((Archived) = 0) And ((DrawerReset) = 0) And  "

            sql &= "((CashDrawerId) = " & cashDrawerId & ") And ((TerminalId) = " & posStationId & ")) "

            Using Cn As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                Cn.Open()
                Using Cmd As New SqlClient.SqlCommand(sql, Cn)
                    Using Dr As SqlClient.SqlDataReader = Await Cmd.ExecuteReaderAsync()
                        ' The header and closing dashed line are written only when rows exist, so
                        ' no empty section is printed.
                        If Dr.HasRows Then
                            outMessage &= vbCr & MiniReportFormat.CenterLineRpt("CASH DROPS (-)", 40) & vbCr
                            While Await Dr.ReadAsync()
                                ' Each line puts the user's initials, indented three spaces, on
                                ' the left and the amount as currency in the current culture on
                                ' the right.
                                outMessage &= MiniReportFormat.ExpandLineRpt(
                                    "   " & Await PosExtensions.Utilities.MiscUtilities.UserFirstLastInitial(CInt(Dr("UserId"))),
                                    Microsoft.VisualBasic.Strings.FormatCurrency(Dr("Amount"))) & vbCr
                            End While
                            outMessage &= MiniReportFormat.DashedLineRpt()
                            outMessage &= vbCr
                        End If
                        Cmd.Dispose()
                        Dr.Close()
                        Cn.Close()
                        Cn.Dispose()
                    End Using
                End Using
            End Using
            Return outMessage
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' A failure drops the section instead of stopping the caller's report.
            Return String.Empty
        End Try
    End Function

End Class
End Namespace
