' Builds two plain-text end-of-day subreports of voided tickets that are not combined, split or
' archived: a summary with one dated line per ticket, and a detail view that adds the voiding user
' and the priced line items. Both methods query matching rows from Tickets. For each row they
' await helper lookups, format lines with MiniReportFormat and add the ticket total to a running
' grand total. Each method returns an empty string when no rows match, or when any step throws, in
' which case the error is logged and whatever reader, command and connection exist are released.
' The vatTax flag is only passed through to the ticket total lookup.
Imports LormeTia
Imports LormeTia.Enums
Imports PosExtensions.Manager.EndOfDay
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog


Namespace Manager.EndOfDay
    Partial Public Class ManagerEndOfDay


        ''' <summary>
        ''' Output is a translated header with an order count, then one line per ticket holding its
        ''' id, a padded short date, the time and the currency total, then a rule and the grand
        ''' total.
        ''' </summary>
        Private Shared Async Function VoidedOrdersSummaryReport(vatTax As Boolean) As Task(Of String)
            Dim sqlCmd As SqlClient.SqlCommand = Nothing
            Dim sqlrd As SqlClient.SqlDataReader = Nothing
            Dim sqlCon As SqlClient.SqlConnection = Nothing
            Try
                Dim report As String = String.Empty
                Dim total As Double = 0

                ' Uses the same filter as the details report, so both sections list the same
                ' tickets.
                Dim cSql = "SELECT TicketId, DelayOrderDateTime FROM Tickets WHERE Void=1 And Combined=0 And Split=0 And Archived=0"
                sqlCon = New SqlClient.SqlConnection(ConnString(False))
                sqlCon.Open()
                sqlCmd = New SqlClient.SqlCommand(cSql, sqlCon)
                sqlrd = Await sqlCmd.ExecuteReaderAsync()
                ' The header is written only when rows exist, so an empty day yields an empty
                ' string rather than a header showing zero.
                If sqlrd.HasRows Then
                    Dim tempStr As String = report
                    Dim tempStr2 As String = Await _translations.TranStr(eScreenID.globalTrans, "VOIDED ORDERS SUMMARY")
                    ' The count in the header comes from EndOfDayVoidedOrdersCount, not from the
                    ' rows read here.
                    Dim totalOrders As Integer = Await EndOfDayVoidedOrdersCount()
                    report = tempStr & vbCr & MiniReportFormat.SubreportHeader(tempStr2 & " (" & totalOrders & ")") & vbCr 'define subreport
                    While Await sqlrd.ReadAsync()
                        ' The date is padded to 10 characters so that the time starts in the same
                        ' column on every line; a DBNull value makes CDate throw, which sends
                        ' control to the catch block.
                        Dim orderDateTime As String = PadChars(CDate(sqlrd.Item("DelayOrderDateTime")).ToShortDateString(), 10) &
                                                             " " & CDate(sqlrd.Item("DelayOrderDateTime")).ToShortTimeString()
                        Dim ticketTotal = Await OrderFunctions.GetTicketTotal(Convert.ToInt32(sqlrd.Item("TicketId")), vatTax)
                        ' Totals accumulate as Double; for example, tickets of 12.50 and 7.25 give
                        ' a printed grand total of 19.75.
                        total += ticketTotal
                        report &= MiniReportFormat.ExpandLineRpt("   #" & Convert.ToString(sqlrd.Item("TicketId")) & " " & orderDateTime, FormatCurrency(ticketTotal)) & vbCr
                    End While

                    ' An empty left side puts the rule and the grand total in the right-hand
                    ' column, under the ticket amounts.
                    report &= MiniReportFormat.ExpandLineRpt(String.Empty, "==========") & vbCr
                    report &= MiniReportFormat.ExpandLineRpt(String.Empty, FormatCurrency(total)) & vbCr
                End If

                sqlCmd.Dispose()
                sqlrd.Close()
                sqlCon.Close()
                sqlCon.Dispose()

                Return report
            Catch ex As Exception
                ' The null-conditional calls are needed because the failure may occur before the
                ' reader, command or connection was created.
                WriteErrorLog(ex)
                sqlrd?.Close()
                sqlCmd?.Dispose()
                sqlCon?.Dispose()
                Return String.Empty
            End Try
        End Function


        ''' <summary>
        ''' Each ticket block shows the id with its total, the voiding user with the ticket
        ''' timestamp, a blank line, the priced items and a closing separator line; a rule and the
        ''' grand total follow all blocks.
        ''' </summary>
        Private Shared Async Function VoidedOrdersDetailsReport(vatTax As Boolean) As Task(Of String)
            Dim sqlCmd As SqlClient.SqlCommand = Nothing
            Dim sqlrd As SqlClient.SqlDataReader = Nothing
            Dim sqlCon As SqlClient.SqlConnection = Nothing
            Try
                Dim report As String = String.Empty
                Dim total As Double = 0
                Dim userName As String = String.Empty

                Dim cSql = "Select TicketId, VoidUserId From Tickets Where Void=1 And Combined=0 And Split=0 And Archived=0"
                sqlCon = New SqlClient.SqlConnection(ConnString(False))
                sqlCon.Open()
                sqlCmd = New SqlClient.SqlCommand(cSql, sqlCon)
                sqlrd = Await sqlCmd.ExecuteReaderAsync()
                If sqlrd.HasRows Then
                    Dim tempStr As String = report
                    Dim tempStr2 As String = Environment.NewLine
                    Dim tempStr3 As String = Await _translations.TranStr(eScreenID.globalTrans, "VOIDED ORDER DETAILS")
                    Dim totalOrders As Integer = Await EndOfDayVoidedOrdersCount()
                    report = tempStr & tempStr2 & MiniReportFormat.SubreportHeader(tempStr3 & " (" & totalOrders & ")") & Environment.NewLine 'define subreport
                    While Await sqlrd.ReadAsync()
                        Dim ticket As Ticket = Await OrderEntry.GetOrder(CInt(sqlrd.Item("TicketId")))
                        Dim ticketDetail = Await OrderEntry.GetOrderDetails(CInt(sqlrd.Item("TicketId")), 20, True, "")
                        Dim voidUser As User = Await _userAndPermissionsClasses.UserById(CInt(sqlrd.Item("VoidUserId")))
                        ' The name is shown last name first.
                        userName = voidUser.LastName & " " & voidUser.FirstName
                        ' A null TimeDateStamp prints the default DateTime value instead of
                        ' failing.
                        Dim timeDateStamp As String = ticket.TimeDateStamp.GetValueOrDefault.ToShortDateString() & " " &
                                                           ticket.TimeDateStamp.GetValueOrDefault.ToShortTimeString()
                        Dim ticketTotal = Await OrderFunctions.GetTicketTotal(Convert.ToInt32(sqlrd.Item("TicketId")), vatTax)
                        report &= MiniReportFormat.ExpandLineRpt("   #" & ticket.TicketId, FormatCurrency(ticketTotal)) & Environment.NewLine
                        report &= MiniReportFormat.ExpandLineRpt("   " & userName, timeDateStamp) & Environment.NewLine
                        report &= Environment.NewLine
                        For Each itm In ticketDetail
                            ' Lines priced at zero or less are left out. Discount and coupon lines
                            ' are indented further and show no quantity, so they read as
                            ' adjustments under the items.
                            If itm.Price > 0 Then
                                If Not (itm.ItemTypeId = eItemTypeId.Discount) And Not (itm.ItemTypeId = eItemTypeId.Coupon) Then
                                    report &= MiniReportFormat.ExpandLineRpt("   " & itm.Quantity & " " & itm.ItemName,
                                            FormatCurrency(itm.PriceTotal)) &
                                            Environment.NewLine
                                Else
                                    report &= MiniReportFormat.ExpandLineRpt("      " & itm.ItemName,
                                            FormatCurrency(itm.PriceTotal)) &
                                            Environment.NewLine
                                End If
                            End If
                        Next
                        ' CenterLineRpt with "*" and 40 ends each ticket's block.
                        report &= MiniReportFormat.CenterLineRpt("*", 40) & Environment.NewLine
                        total += ticketTotal
                    End While

                    report &= MiniReportFormat.ExpandLineRpt(String.Empty, "==========") & Environment.NewLine
                    report &= MiniReportFormat.ExpandLineRpt(String.Empty, FormatCurrency(total)) & Environment.NewLine
                End If

                sqlCmd.Dispose()
                sqlrd.Close()
                sqlCon.Close()
                sqlCon.Dispose()

                Return report
            Catch ex As Exception
                ' The cleanup and the empty result match the summary report, so one failing
                ' subreport does not stop the rest of the end-of-day output.
                WriteErrorLog(ex)
                sqlrd?.Close()
                sqlCmd?.Dispose()
                sqlCon?.Dispose()
                Return String.Empty
            End Try

        End Function

    End Class
End Namespace
