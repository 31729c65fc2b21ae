' Builds two text sections of a cash drawer report for one drawer on one terminal. The first reads
' voided transactions from the database and writes one block per void, followed by a total. The
' second adds and subtracts six awaited totals to get one cash-in-drawer line. Both return lines
' ended by carriage returns. If anything throws, they log the exception and return an empty
' string, so a caller can append the result either way.
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog
Imports System.Data.Common
Imports System.Data.SqlClient

Namespace Manager.DrawerReset
Partial Public Class ManagerCashDrawers

#Region "Drawer Report"


#Region "Print Drawer Report"

    ''' <summary>
    ''' Returns an empty string when no rows match, so a drawer with no voids prints no title,
    ''' entries or total.
    ''' </summary>
    Private Shared Async Function DrawerTransactionVoidsReport(cashDrawerId As Integer, posStationId As Integer) As Task(Of String)

        Try

            _settleScreenClasses.TransactionTypesList(False, False, False)

            ' Running sum of each row's Amount, which is also printed under the entries as the
            ' voids total.
            Dim totalVoids As Double = 0
            Dim reportData As String = String.Empty

            Dim sqlstring As String = "SELECT Transactions.TransactionId,Transactions.TimeDateStamp, "
            sqlstring += "Transactions.Amount, TransactionTypes.TransactionType, Transactions.TicketId, "
            sqlstring += "Users.FirstName +N' ' + Users.LastName As Cashier, OrderTypes.OrderType "
            ' Inner joins leave out any void without a matching transaction type, ticket, order
            ' type or user.
            sqlstring += "FROM Transactions INNER JOIN "
            sqlstring += "TransactionTypes ON Transactions.TransactionTypeId = "
            sqlstring += "TransactionTypes.TransactionTypeId INNER JOIN "
            sqlstring += "Tickets ON Transactions.TicketID = Tickets.TicketId INNER JOIN "
            sqlstring += "OrderTypes ON Tickets.OrderTypeId = OrderTypes.OrderTypeId INNER JOIN "
            ' The cashier shown is the user who took the transaction.
            sqlstring += "Users ON Transactions.UserId = Users.UserId "
            ' Only rows flagged void whose Archived and DrawerReset flags are both 0 are selected,
            ' and only for the given drawer and terminal.
            sqlstring += "WHERE Transactions.Void = 1 AND Transactions.Archived = 0 "
            sqlstring += "AND Transactions.DrawerReset = 0 "
            sqlstring += "And Transactions.CashDrawerId = @CashDrawerId "
            sqlstring += "And Transactions.TerminalId = @TerminalId"

            Dim conn = New SqlConnection(ConnString(False))
            conn.Open()

            Dim cmd As SqlCommand = New SqlCommand(sqlstring, conn)
            cmd.Parameters.AddWithValue("@CashDrawerId", cashDrawerId)
            cmd.Parameters.AddWithValue("@TerminalId", posStationId)

            Dim myReader As SqlDataReader = Await cmd.ExecuteReaderAsync
            If myReader.HasRows Then

                Dim title As String = Await TranStr(eScreenID.GeneralOrderViewS, "VOIDED TRANSACTIONS")
                reportData += vbCr & MiniReportFormat.CenterLineRpt(title, 40) & vbCr

                Do While Await myReader.ReadAsync
                    ' The column value is an Object, converted implicitly to Double when added to
                    ' the total.
                    totalVoids += myReader("Amount")

                    ' Each void takes four lines: cashier and time (for example "3:05 PM"), ticket
                    ' number and order type, transaction type and amount, then a blank line.
                    reportData += MiniReportFormat.ExpandLineRpt("   " + myReader("Cashier"), Strings.Format(myReader("TimeDateStamp"), "h:mm tt")) & vbCr

                    Dim orderLabel As String = Await TranStr(eScreenID.GeneralOrderViewS, "ORDER")
                    reportData += MiniReportFormat.ExpandLineRpt("   " & orderLabel & " #" & myReader("TicketId"), myReader("OrderType")) & vbCr

                    ' Passing -1 for the digit count makes FormatCurrency use the regional default
                    ' number of decimals.
                    reportData += MiniReportFormat.ExpandLineRpt("   " + myReader("TransactionType"), Strings.FormatCurrency(myReader("Amount"), -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)) & vbCr
                    reportData += vbCr
                Loop

                reportData += MiniReportFormat.ExpandLineRpt("   ", "---------") & vbCr
                reportData += MiniReportFormat.ExpandLineRpt("   VOIDS TOTAL: ", Strings.FormatCurrency(totalVoids, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)) & vbCr
                reportData += MiniReportFormat.DashedLineRpt & vbCr

            End If

            cmd.Dispose()
            myReader.Close()

            conn.Close()
            conn.Dispose()

            Return reportData

        Catch ex As Exception
            ' On any failure the section is reduced to an empty string after logging.
            WriteErrorLog(ex)
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Cash in drawer is the start amount plus cash transactions, driver deposits and server
    ''' deposits, minus cash drops, payouts and the deposits offset. For example, 100 + 250 + 40 +
    ''' 60 - 200 - 15 - 5 = 230.
    ''' </summary>
    Private Shared Async Function TotalCashInDrawerReport(cashDrawerId As Integer, posStationId As Integer, ByVal startAmount As Double) As Task(Of String)

        Try

            Dim reportData As String = String.Empty
            Dim cashFromSales As Double
            Dim totalOrderCash As Double
            Dim totalCashDeposits As Double
            Dim totalCashDrops As Double
            Dim totalCashPayouts As Double

            ' Each variable holds a running total rather than the amount its name suggests. The
            ' helper totals are awaited one after another.
            cashFromSales = startAmount + Await CashTransactionsTotal(cashDrawerId, posStationId)
            totalOrderCash = cashFromSales + Await DriverDepositsTotal(cashDrawerId, posStationId)
            totalCashDeposits = totalOrderCash + Await ServerDepositsTotal(cashDrawerId, posStationId)
            totalCashDrops = totalCashDeposits - Await CashDropsTotal(cashDrawerId, posStationId)
            totalCashPayouts = totalCashDrops - Await DrawerPayoutsTotal(cashDrawerId, posStationId)
            Dim cashInDrawer As Double = totalCashPayouts - Await DepositsOffset(cashDrawerId, posStationId)

            Dim title As String = Await TranStr(eScreenID.GeneralOrderViewS, "CASH IN DRAWER")
            ' The output is a single line with the translated title on the left and the currency
            ' amount on the right.
            reportData += vbCr & MiniReportFormat.ExpandLineRpt("   " & title, Strings.FormatCurrency(cashInDrawer, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)) & vbCr

            Return reportData

        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try

    End Function

#End Region


#End Region

End Class
End Namespace
