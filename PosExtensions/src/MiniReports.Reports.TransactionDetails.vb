' Builds a plain-text report of every non-voided transaction whose timestamp falls between the two
' date strings, inclusive. Transaction types, enabled users and order types are loaded into memory
' once, and each transaction is matched against them. Each transaction's order type is looked up
' through its ticket with its own database query. Each transaction adds three aligned lines and a
' blank line, and its amount goes into a running total. The total is printed between dashed lines,
' or a centered no-transactions message is printed instead.
Imports Microsoft.VisualBasic
Imports System.Data.Entity
Imports SettingsHelpers
Imports LormeTia
Imports LormeTia.Enums

Partial Public Class MiniReports

    Public Shared Async Function TransactionDetails(startDate As String, endDate As String) As Task(Of MiniReportInfo)

        Try
            Using db = New AppDBContext
                Dim total As Double = 0

                Dim order = Await _translations.TranStr(eScreenID.REPORTS, "ORDER")
                Dim cashier = Await _translations.TranStr(eScreenID.REPORTS, "CASHIER")

                ' The report opens with a carriage return and then the printed date range.
                Dim rpt = vbCr & Await _miniReportHelpers.PrintDateRange(startDate, endDate)

                Dim transactionTypes = Await db.TransactionTypes.ToListAsync()
                ' Disabled users are left out, so a transaction by a disabled cashier finds no
                ' user and prints only the cashier label.
                Dim users = Await db.Users.Where(Function(x) x.Disable = False).ToListAsync()
                Dim orderTypes = Await db.OrderTypes.ToListAsync()
                ' CDate parses both strings; a date that cannot be parsed throws, and the Catch
                ' block then returns Nothing.
                Dim transactions = Await db.Transactions.Where(Function(x) x.Void = False AndAlso
                                                                           x.TimeDateStamp >= CDate(startDate) AndAlso
                                                                           x.TimeDateStamp <= CDate(endDate)).ToListAsync()

                If transactions.Count > 0 Then
                    For Each r As Transaction In transactions
                        ' If no ticket matches, the default value is used, no order type matches
                        ' it, and DefaultIfEmpty turns the name into an empty string.
                        Dim orderTypeId = Await db.Tickets.Where(Function(x) x.TicketId = r.TicketId).
                                                           Select(Function(x) x.OrderTypeId).FirstOrDefaultAsync()
                        Dim orderType = orderTypes.Where(Function(x) x.OrderTypeId = orderTypeId).
                                                   Select(Function(x) x.OrderType1).DefaultIfEmpty("").FirstOrDefault
                        Dim tranType = (From s In transactionTypes
                                        Where s.TransactionTypeId = r.TransactionTypeId
                                        Select s.TransactionType1).FirstOrDefault
                        Dim user = (From v In users
                                    Where v.UserId = r.UserId).FirstOrDefault

                        rpt &= MiniReportFormat.ExpandLineRpt("   " & orderType, "ORDER " & r.TicketId) & Environment.NewLine

                        rpt &= MiniReportFormat.ExpandLineRpt("   " & tranType, FormatCurrency(r.Amount)) & Environment.NewLine

                        ' With no user, "CASHIER: " & Nothing & " " & Nothing gives "CASHIER:  ",
                        ' and Trim reduces it to "CASHIER:".
                        rpt &= MiniReportFormat.ExpandLineRpt("   " & Trim(cashier & ": " & user?.LastName & " " & user?.FirstName), "POS " & r.TerminalId) & Environment.NewLine

                        rpt &= Environment.NewLine

                        'totals
                        total += r.Amount.Value
                    Next
                    rpt &= vbNewLine & MiniReportFormat.DashedLineRpt() & vbCr

                    rpt = rpt & MiniReportFormat.ExpandLineRpt("     " & Await _translations.TranStr(eScreenID.REPORTS, "REPORT TOTAL"), FormatCurrency(total)) & vbCr

                    rpt &= MiniReportFormat.DashedLineRpt() & vbCr

                Else
                    ' The message is centered in a 40-character line.
                    rpt = rpt & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.REPORTS, "NO TRANSACTIONS FOUND"), 40)
                End If

                rpt &= vbCr

                Return New MiniReportInfo With {
                    .Sql = "",
                    .ReportText = rpt
                }
            End Using
        Catch ex As Exception
            ' Every failure is logged and returns Nothing instead of a report, so callers must
            ' check for Nothing.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try


    End Function


End Class
