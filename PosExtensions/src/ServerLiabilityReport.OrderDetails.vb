' Lists a server's open orders with each order's total and outstanding balance, and sums the order
' totals. Tickets are read in id order, excluding void and archived tickets, tickets with a
' nonzero DeliveryStatus, and delayed orders whose scheduled time is still in the future. The
' balance for each ticket comes from OrderFunctions.GetTicketBalance. Each ticket is also appended
' to the shared openOrders list, and the rounded sum is stored in ordersTotal for
' ServerLiabilityReportInfo.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports PosExtensions.OrderFunctions
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.Utilities

Partial Public Class ServerLiabilityReport

    Private Async Function strTicketDetails(lUserId As Integer) As Task(Of String)

        Try
            Dim strSQL As String = String.Empty
            Dim strAmount As String = String.Empty
            Dim DBConnection As SqlConnection = Nothing
            Dim DBCommand As SqlCommand = Nothing
            Dim dr As SqlDataReader = Nothing
            Dim intTotalItems As Integer = 0
            Dim dblSubTotal As Double

            Dim strTemp As String = String.Empty
            Dim strLiabilityTextLog As String = String.Empty
            Dim strHeader As String
            Dim strAdd As String
            Dim blnVAT = Await MiscUtilities.GetBool("VatTax", False)
            Dim dblAmount As Double
            Dim strColumnHeader As String = String.Empty
            dblSubTotal = 0


            Dim subtotalDisplay = Await MiscUtilities.GetBool("ServerReportTicketDetails", False)

            ' TicketTotal is computed in SQL as subtotal plus the three taxes, gratuity, delivery
            ' charge and surcharge, minus discount; for example 20.00 + 1.60 tax + 3.00 tip − 2.00
            ' discount = 22.60.
            strSQL = "SELECT Tickets.TicketId, [Subtotal]+[Tax1]+[Tax2]+[Tax3]+[GratuityAmount]-[Discount]+[DeliveryCharge]+[SurchargeAmount] AS TicketTotal, "
            strSQL = strSQL & "Tickets.Settled, Tickets.DeliveryStatus From Tickets "
            strSQL = strSQL & "Where (Tickets.Void=0) And (Tickets.Archived=0) And (DeliveryStatus=0) And (Tickets.DelayOrder = 0 Or (Tickets.DelayOrder<>0 And Tickets.DelayOrderDateTime<=GetDate())) And Tickets.UserId=@UserId"
            strSQL = strSQL & " ORDER BY Tickets.TicketId;"

            ' When the VatTax setting is on, the tax terms are removed from the SQL text, so the
            ' example above would total 21.00; this depends on the column expression keeping the
            ' exact text "[Tax1]+[Tax2]+[Tax3]+".
            If blnVAT Then strSQL = strSQL.Replace("[Tax1]+[Tax2]+[Tax3]+", String.Empty)


            Try
                DBConnection = New SqlConnection(ConnectionString.ConnString(False))
                DBConnection.Open()
                DBCommand = New SqlCommand(strSQL, DBConnection)
                DBCommand.Parameters.AddWithValue("@UserId", lUserId)
                dr = Await DBCommand.ExecuteReaderAsync

                If dr.HasRows Then

                    strTemp = strLiabilityTextLog
                    strLiabilityTextLog = strTemp & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.MultipleScreens, "ORDERS"), 40) & VBNewLine

                    Do While Await dr.ReadAsync
                        intTotalItems = intTotalItems + 1

                        ' The balance is fetched per ticket with the same VAT flag, and any
                        ' nonzero result, including a negative one, is shown as owed.
                        dblAmount = Await OrderFunctions.GetTicketBalance(dr.Item("TicketId"), blnVAT)

                        If dblAmount <> 0 Then
                            strColumnHeader = FormatCurrency(dblAmount, -1) & " " & Await _translations.TranStr(eScreenID.MultipleScreens, "OWED")
                        Else
                            strColumnHeader = Await _translations.TranStr(eScreenID.MultipleScreens, "SETTLED")
                        End If

                        ' Order lines print only when ServerReportTicketDetails is on; the count,
                        ' the open-order list and the subtotal are kept either way.
                        If subtotalDisplay Then
                            strTemp = strLiabilityTextLog
                            strLiabilityTextLog = strTemp & MiniReportFormat.ExpandLineRpt("   #" & dr("TicketId") & "/" & FormatCurrency(dr("TicketTotal"), -1), strColumnHeader) & VBNewLine
                        End If

                        Dim newDetails As New LiabilityReportOpenOrderInfo
                        newDetails.OrderId = dr("TicketId")
                        newDetails.BalanceDue = dblAmount
                        openOrders.Add(newDetails)

                        ' Each total is rounded to two decimals before being added, so the sum
                        ' matches the printed lines.
                        dblSubTotal = dblSubTotal + FormatNumber(dr("TicketTotal"), 2)
                    Loop

                    If subtotalDisplay Then
                        strTemp = strLiabilityTextLog
                        strLiabilityTextLog = strTemp & MiniReportFormat.ExpandLineRpt("         ", "---------------") & VBNewLine
                    End If

                    ' The total line is written whenever rows exist, regardless of the detail
                    ' setting, and shows the ticket count in parentheses.
                    strLiabilityTextLog = strLiabilityTextLog & MiniReportFormat.ExpandLineRpt("         ", Await _translations.TranStr(eScreenID.MultipleScreens, "ORDERS") & " " & Await _translations.TranStr(eScreenID.MultipleScreens, "TOTAL") & " (" & intTotalItems.ToString & "):  " & FormatNumber(dblSubTotal, 2)) & VBNewLine & VBNewLine
                End If


                DBCommand.Dispose()
                dr.Close()
                DBConnection.Close()
                DBConnection.Dispose()
            Finally
                ' Runs on both success and failure, so the reader, command and connection are
                ' released even if GetTicketBalance or the reader throws.
                If dr IsNot Nothing Then dr.Close()
                If DBCommand IsNot Nothing Then DBCommand.Dispose()
                If DBConnection IsNot Nothing Then DBConnection.Dispose()
            End Try

            ' Stays 0 when the user has no qualifying tickets; if the query throws, this step is
            ' skipped and ordersTotal keeps its earlier value.
            ordersTotal = FormatNumber(dblSubTotal, 2)

            Return strLiabilityTextLog

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "strTicketDetails")
            Return String.Empty
        End Try
    End Function


End Class
