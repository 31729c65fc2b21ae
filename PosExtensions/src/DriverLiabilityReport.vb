' Builds a 40-column text report of one driver's open deliveries and deposits, and turns what
' remains into a liability state for the screen. One query totals each delivered ticket that is
' neither void nor archived, listing it as an order line. A second query on the same connection
' sums the driver's deposits. The difference, rounded to cents, picks one of three outcomes. Each
' outcome sets the button states, the background colour and the liability text, and that text also
' closes the report.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports PosExtensions.Utilities

''' <summary>
''' The liability of a delivery driver, laid out as ServerLiabilityReport lays out a server's:
''' the open deliveries the driver took out, the deposits the driver made, and what is left.
''' </summary>
Public Class DriverLiabilityReport

    ''' <summary>
    ''' A positive liability means the driver owes the house, a negative one that the house owes
    ''' the driver. With VAT the taxes are already in the prices and are not added. Returns
    ''' Nothing on error.
    ''' </summary>
    Public Async Function DriverLiabilityReportInfo(userId As Integer, vatTax As Boolean, miniReportHeaderText As MiniReportHeaderText) As Task(Of LiabilityReportInfo)
        Try
            Dim reportInfo As New LiabilityReportInfo
            Dim reportText As String = MiniReportFormat.MiniReportHeader(miniReportHeaderText, Await _translations.TranStr(eScreenID.MultipleScreens, "DRIVER LIABILITIES"), "")
            reportText &= MiniReportFormat.CenterLineRpt(UCase(Await MiscUtilities.UserFullNameFirstLast(userId)), 40) & vbNewLine
            reportText &= MiniReportFormat.CenterLineRpt("-----------------------------------", 40) & vbNewLine

            Dim ordersTotal As Double = 0
            Dim deliveryCharges As Double = 0
            Dim depositsTotal As Double = 0

            ' OrderTotal adds the subtotal, three taxes, gratuity, delivery charge and surcharge,
            ' then takes off the discount. For example, subtotal 20, taxes 1.60, discount 2 and
            ' delivery 3 give 22.60.
            Dim sql As String = "Select Tickets.TicketId, (Tickets.Subtotal+Tickets.Tax1+Tickets.Tax2+Tickets.Tax3-Tickets.Discount+Tickets.GratuityAmount+Tickets.DeliveryCharge+Tickets.SurchargeAmount) As OrderTotal, Tickets.DeliveryCharge " &
                "From Deliveries INNER JOIN Tickets ON Deliveries.TicketId = Tickets.TicketId " &
                "Where Tickets.Void=0 AND Tickets.Archived=0 AND Deliveries.Void=0 AND Deliveries.Archived=0 AND Deliveries.UserId = @UserId Order By Tickets.TicketId"
            ' The tax columns are dropped by exact text match, so this only works while the query
            ' keeps that text unchanged. Under VAT the example ticket gives 21.00.
            If vatTax Then sql = sql.Replace("+Tickets.Tax1+Tickets.Tax2+Tickets.Tax3", String.Empty)

            ' The order reader is closed by its Using before the deposit query runs on this
            ' connection, since a connection allows one open reader unless multiple active result
            ' sets are enabled.
            Using connection As New SqlConnection(ConnectionString.ConnString(False))
                connection.Open()
                Using command As New SqlCommand(sql, connection)
                    command.Parameters.AddWithValue("@UserId", userId)
                    Using reader = Await command.ExecuteReaderAsync()
                        Do While Await reader.ReadAsync()
                            Dim orderTotal As Double = DbHelpers.DoubleOrDefault(reader("OrderTotal"), 0)
                            ordersTotal += orderTotal
                            ' Delivery charges are already inside each order total. They are
                            ' summed again only to be returned in DeliveryCharges and do not
                            ' change the liability.
                            deliveryCharges += DbHelpers.DoubleOrDefault(reader("DeliveryCharge"), 0)
                            reportText &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MultipleScreens, "ORDER") & " " & reader("TicketId").ToString, FormatNumber(orderTotal, 2)) & vbNewLine
                        Loop
                    End Using
                End Using

                Using command As New SqlCommand("Select Sum(Amount) From ServerDeposits Where (Void = 0) And (EndShift = 0) And (Archived = 0) And (UserId = @UserId)", connection)
                    command.Parameters.AddWithValue("@UserId", userId)
                    ' Deposits already closed by an end of shift are excluded. A sum over no rows
                    ' is NULL, which is read here as 0.
                    depositsTotal = DbHelpers.DoubleOrDefault(Await command.ExecuteScalarAsync(), 0)
                End Using
            End Using

            ' Rounded to cents, as the server report does, so floating error cannot decide the branch.
            Dim liability As Double = FormatNumber(ordersTotal - depositsTotal, 2)

            reportText &= MiniReportFormat.CenterLineRpt("-----------------------------------", 40) & vbNewLine
            reportText &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MultipleScreens, "ORDERS") & ":  ", FormatNumber(ordersTotal, 2) & "+") & vbNewLine
            ' The deposits line is left out when nothing was deposited.
            If depositsTotal > 0 Then reportText &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MultipleScreens, "DEPOSITS") & ":  ", FormatNumber(depositsTotal, 2) & "-") & vbNewLine
            reportText &= MiniReportFormat.CenterLineRpt("-----------------------------------", 40) & vbNewLine

            ' Orders of 52.40 less deposits of 50.00 give 2.40, so the driver owes and may
            ' deposit. Orders of 40.00 against 50.00 give -10.00, shown as receiving +10.00 with
            ' deposits off. Ending the shift is enabled in all three cases.
            If liability > 0 Then
                reportInfo.EndShiftButtonEnabled = True
                reportInfo.DepositButtonEnabled = True
                reportInfo.BackgroundColor = "Crimson"
                reportInfo.LiabilityText = Await _translations.TranStr(eScreenID.MultipleScreens, "OWES") & ":  " & FormatCurrency(liability, -1)
            ElseIf liability < 0 Then
                reportInfo.EndShiftButtonEnabled = True
                reportInfo.DepositButtonEnabled = False
                reportInfo.BackgroundColor = "DarkGoldenrod"
                reportInfo.LiabilityText = Await _translations.TranStr(eScreenID.MultipleScreens, "RECEIVES") & ":  +" & FormatCurrency(Math.Abs(liability), -1)
            Else
                reportInfo.EndShiftButtonEnabled = True
                reportInfo.DepositButtonEnabled = False
                reportInfo.BackgroundColor = "DarkGreen"
                reportInfo.LiabilityText = Await _translations.TranStr(eScreenID.MultipleScreens, "NO BALANCE DUE")
            End If
            reportText &= MiniReportFormat.CenterLineRpt(reportInfo.LiabilityText, 40) & vbNewLine & vbNewLine

            reportInfo.Liability = liability
            reportInfo.DeliveryCharges = deliveryCharges
            reportInfo.Report = reportText
            Return reportInfo
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DriverLiabilityReportInfo")
            ' Callers get Nothing rather than an empty report, so they must check for it.
            Return Nothing
        End Try
    End Function

End Class
