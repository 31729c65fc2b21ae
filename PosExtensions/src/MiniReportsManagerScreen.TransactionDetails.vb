' Builds a plain-text report of every transaction that is neither archived nor voided, and returns
' it as the ReportText of a MiniReportInfo. Transaction types, enabled users and order types are
' loaded once as lookup lists, and each transaction then needs one more query to find its ticket's
' order type. Each entry is three padded lines plus a blank line, and the amounts are summed into
' a total between dashed lines. Any exception is logged and Nothing is returned, so callers must
' handle a null result.
Imports System.ComponentModel.Design
Imports System.Data.Entity
Imports System.Reflection.Emit
Imports System.Transactions
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers


Partial Public Class MiniReportsManagerScreen
    Public Async Function TransactionDetails() As Task(Of MiniReportInfo)
        Try
            Using db As New AppDBContext
                Dim reportTotal As Double = 0

                Dim orderText = Await _translations.TranStr(eScreenID.Reports, "ORDER")
                Dim cashierText = Await _translations.TranStr(eScreenID.Reports, "CASHIER")

                Dim txt As String = System.Environment.NewLine

                Dim arrTransactionType = Await db.TransactionTypes.ToListAsync()

                Dim arrUser = Await db.Users.Where(Function(x) x.Disable = False).ToListAsync()

                Dim arrOrderType = Await db.OrderTypes.ToListAsync

                Dim arrTrans = Await db.Transactions.Where(Function(x) x.Archived = False AndAlso x.Void = False).ToListAsync()

                If arrTrans.Count > 0 Then

                    For Each item In arrTrans
                        ' This query runs once per transaction, so report time grows with the
                        ' transaction count; if no order type matches, DefaultIfEmpty leaves the
                        ' order type column blank.
                        Dim currentOrderType = Await db.Tickets.Where(Function(x) x.TicketId = item.TicketId).Select(Function(x) x.OrderTypeId).FirstOrDefaultAsync()

                        Dim orderType = arrOrderType.Where(Function(x) x.OrderTypeId = currentOrderType).Select(Function(x) x.OrderType1).DefaultIfEmpty("").FirstOrDefault
                        Dim nameOfTransaction = arrTransactionType.Where(Function(x) x.TransactionTypeId = item.TransactionTypeId).Select(Function(x) x.TransactionType1).FirstOrDefault()
                        Dim userTran = arrUser.Where(Function(x) x.UserId = item.UserId).FirstOrDefault

                        txt = txt & ExpandLineRpt("   " & orderType, "ORDER " & item.TicketId) & System.Environment.NewLine
                        txt = txt & ExpandLineRpt("   " & nameOfTransaction, FormatCurrency(item.Amount)) & System.Environment.NewLine
                        ' Only enabled users were loaded, so a disabled or missing cashier gives
                        ' Nothing; the null-conditional calls then leave the name empty, and Trim
                        ' removes the leftover spaces.
                        txt = txt & ExpandLineRpt("   " & Trim(cashierText & ": " & userTran?.LastName & " " & userTran?.FirstName), "POS " & item.TerminalId) & System.Environment.NewLine
                        txt = txt & System.Environment.NewLine

                        reportTotal += item.Amount
                    Next
                    txt = txt & vbCrLf & DashedLineRpt() & vbCr
                    txt = txt & ExpandLineRpt("     " & Await _translations.TranStr(eScreenID.Reports, "REPORT TOTAL"), FormatCurrency(reportTotal)) & vbCr
                    txt = txt & DashedLineRpt() & vbCr


                Else
                    ' With no transactions, the translated message is centred in a 40-character
                    ' width in place of a total.
                    txt = txt & CenterLineRpt(Await _translations.TranStr(eScreenID.Reports, "NO TRANSACTIONS FOUND"), 40)
                End If
                txt = txt & System.Environment.NewLine
                Return New MiniReportInfo() With {.Sql = "", .ReportText = txt}
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

End Class
