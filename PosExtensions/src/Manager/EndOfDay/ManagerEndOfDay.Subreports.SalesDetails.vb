' Builds two plain-text subreports for the manager end-of-day report. Each returns its text, or an
' empty string when there is nothing to show or when an exception was logged. The revenue-center
' report walks every revenue center in name order against every item type. For each pair it asks
' GetGroupedItemsByRevenueCenterAndItemType for text and a total, and rolls these into item-type,
' center and report totals. The server report runs one grouped SQL query over non-void, unarchived
' tickets and prints one line per user. Both lay out lines with MiniReportFormat and take header
' text from _translations.
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports PosExtensions.Utilities

Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay

#Region " Subreports "

    ''' <summary>
    ''' Sections appear only where totals are positive. A center's name is printed once, before its
    ''' first item type with a positive total. If the grand total is zero or less, an empty string
    ''' is returned even though a header was built.
    ''' </summary>
    Private Shared Async Function SalesByRevenueCenterDetailsReport(ByVal includeScheduledOrders As Boolean) As Task(Of String)

        Try

            Dim revenueCenters As IEnumerable(Of RevenueCenter) = Await OrderEntry.GetRevenueCenters("")
            Dim itemTypes As IEnumerable(Of ItemType) = Await OrderEntry.GetItemTypes()

            Dim reportTotal As Double = 0
            Dim rvcTotal As Double = 0
            Dim result As String = String.Empty
            Dim rvcPrinted As Boolean = False

            ' The header and RevenueCentersFix run only when at least one revenue center was
            ' returned; the centers iterated are those read before the fix.
            If revenueCenters.Count > 0 Then
                result += vbCr + MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.SubReports, "SUBTOTAL BY REVENUE CENTER DETAILS")) + vbCr
                Await _revenueCenterHelpers.RevenueCentersFix(False, "", "")
            End If

            For Each rvcn As RevenueCenter In revenueCenters.OrderBy(Function(x) x.RevenueCenter1)

                ' Reset per center so the name and subtotal belong only to the current center.
                rvcPrinted = False
                rvcTotal = 0

                For Each itemTypeEntry As ItemType In itemTypes

                    Dim groupResult As ReportResult = Await GetGroupedItemsByRevenueCenterAndItemType(rvcn, itemTypeEntry, includeScheduledOrders)

                    ' Totals are added before the positive check, so a negative group still lowers
                    ' the center and report totals without printing its text. Example: groups of
                    ' 50 and -10 give a center total of 40, with only the 50 group listed.
                    reportTotal += groupResult.Total
                    rvcTotal += groupResult.Total

                    If groupResult.Total > 0 Then
                        If Not rvcPrinted Then
                            result += MiniReportFormat.CenterLineRpt(rvcn.RevenueCenter1, 40) + Environment.NewLine
                            rvcPrinted = True
                        End If
                        result += MiniReportFormat.CenterLineRpt(itemTypeEntry.ItemTypeDescription.ToUpper(), 40) + Environment.NewLine
                        result += groupResult.ReportText
                        result += MiniReportFormat.ExpandLineRpt(String.Empty, "==========") + Environment.NewLine
                        result += MiniReportFormat.ExpandLineRpt("   " + itemTypeEntry.ItemTypeDescription.ToUpper() + " TOTAL", FormatCurrency(groupResult.Total)) + Environment.NewLine + Environment.NewLine
                    End If

                Next

                If rvcTotal > 0 Then
                    result += MiniReportFormat.ExpandLineRpt(String.Empty, "==========") + Environment.NewLine
                    result += MiniReportFormat.ExpandLineRpt("   " + rvcn.RevenueCenter1 + " TOTAL", FormatCurrency(rvcTotal)) + Environment.NewLine + Environment.NewLine
                End If

            Next

            If reportTotal > 0 Then
                result += MiniReportFormat.ExpandLineRpt(String.Empty, "==========") + Environment.NewLine
                result += MiniReportFormat.ExpandLineRpt("   REPORT TOTAL", FormatCurrency(reportTotal)) + Environment.NewLine
                result += vbCr
                Return result
            End If

            Return String.Empty

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' vatTax removes the three tax columns from the summed sales, and includeGratuities False
    ''' removes GratuityAmount. Scheduled orders are left out unless includeScheduledOrders is True.
    ''' </summary>
    Private Shared Async Function SalesByServerReport(ByVal vatTax As Boolean,
                                                      ByVal includeScheduledOrders As Boolean,
                                                      ByVal includeGratuities As Boolean) As Task(Of String)


        Try

            Dim result = String.Empty
            Dim query = "SELECT Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]-[Discount]+[SurchargeAmount]+[DeliveryCharge]+[GratuityAmount]) AS TotalSales, "
            query += "Count(Tickets.TicketId) AS CountOfTicketId, Tickets.UserId "
            query += "FROM Tickets WHERE (Tickets.Void=0) AND (Tickets.Archived=0) "
            ' With scheduled orders excluded, a delayed ticket still counts once it is settled;
            ' tickets that are not delayed always count.
            If includeScheduledOrders = False Then
                query += " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
            End If
            query += "GROUP BY Tickets.UserId "

            Dim totalTotal As Double = 0


            ' These Replace calls edit the finished SQL text, so the search strings must match the
            ' SELECT expression exactly. With both applied, the sum becomes
            ' Subtotal-Discount+SurchargeAmount+DeliveryCharge.
            If Not includeGratuities Then query = query.Replace("+[GratuityAmount]", String.Empty)
            If vatTax Then query = query.Replace("+[Tax1]+[Tax2]+[Tax3]", String.Empty)

            Using posConn As New SqlConnection(ConnectionString.ConnString(False))
                posConn.Open()
                Using sCmd As New SqlCommand(query, posConn)
                    Using reader As SqlDataReader = Await sCmd.ExecuteReaderAsync()
                        ' No rows means no header, and the method returns an empty string.
                        If reader.HasRows Then
                            result += vbCr + MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.SubReports, "SALES BY SERVER SUMMARY")) + vbCr
                            Do While Await reader.ReadAsync()
                                totalTotal += Convert.ToDouble(reader("TotalSales"))
                                ' Each line shows the user's name from UserFirstLastInitial
                                ' followed by the ticket count in parentheses, such as "(12)",
                                ' with the user's sales on the right.
                                result += MiniReportFormat.ExpandLineRpt("   " + Await MiscUtilities.UserFirstLastInitial(Convert.ToInt32(reader("UserId"))) +
                                                                  "(" + Convert.ToString(reader("CountOfTicketId")) + ")",
                                                                  FormatCurrency(Convert.ToDouble(reader("TotalSales")))) + vbCr
                            Loop
                            result += MiniReportFormat.ExpandLineRpt(String.Empty, "==========") + vbCr
                            ' The grand total is printed under the rule line with no label.
                            result += MiniReportFormat.ExpandLineRpt(String.Empty, FormatCurrency(totalTotal))
                            result += vbCr
                        End If
                        sCmd.Dispose()
                        reader.Close()
                        posConn.Close()
                        posConn.Dispose()
                    End Using
                End Using
            End Using

            Return result

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try

    End Function


#End Region

End Class
End Namespace
