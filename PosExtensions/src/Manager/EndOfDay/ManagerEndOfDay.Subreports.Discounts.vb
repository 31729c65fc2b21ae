' Builds two text sections of the end-of-day report from ticket data: line-item discounts and
' fixed order discounts. Each function runs one SQL query over tickets that are neither void nor
' archived. Unless scheduled orders are included, delayed orders are also left out until they are
' settled. Each function then reads the rows one at a time, appends one formatted line per row,
' adds a separator and a currency total, and returns the finished text. Headings and labels are
' translated through _translations.TranStr, and any exception is logged and yields an empty
' string.
Imports System.Data.SqlClient
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay

#Region "Subreports"

    'Task 130877
    Private Shared Async Function ItemDiscountsLineItemReport(ByVal includeScheduledOrders As Boolean) As Task(Of String)
        ' Any failure in the query or in formatting is logged, and the caller gets an empty string
        ' rather than a half-built section.
        Try
            Dim rptBuf As String = String.Empty

            Dim strSQL As String = "Select TicketDetails.LineItemDiscountAmount, TicketDetails.LineItemDiscountValue, "
            strSQL += "TicketDetails.LineItemDiscountType, TicketDetails.TicketId "
            strSQL += "From Tickets Inner Join TicketDetails On Tickets.TicketId = TicketDetails.TicketId "
            ' Only lines with a positive discount amount are listed, so zero-discount lines never
            ' reach the report or the total.
            strSQL += "Where (Tickets.Void=0) And (Tickets.Archived=0) And (TicketDetails.LineItemDiscountAmount>0) "
            If Not includeScheduledOrders Then
                ' Ordinary tickets (DelayOrder=0) always count, while delayed ones count only once
                ' settled; for example, DelayOrder=1 with Settled=0 is excluded.
                strSQL += " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
            End If
            ' Sorting by TicketId keeps the discounted lines of one ticket next to each other in
            ' the printout.
            strSQL += "Order By TicketDetails.TicketId"


            ' Running sum of every listed discount amount, printed under the separator after the
            ' loop.
            Dim dblLineTotal As Double = 0D
            Dim dblLineItemDiscountAmount As Double
            Dim lineId As Object
            Dim lineItemDiscountType As Object

            Using sqlConnection1 As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))

                sqlConnection1.Open()

                Dim sqlCmd As New SqlCommand(strSQL, sqlConnection1)

                Using reader As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()

                    ' When nothing matches, the header, separator and total are all skipped and
                    ' the section comes back empty.
                    If reader.HasRows Then
                        'run the report

                        rptBuf &= vbCr & MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.MiscText, "LINE ITEM DISCOUNTS SUMMARY")) & vbCr

                        Do While Await reader.ReadAsync
                            'this position line item discounts
                            dblLineItemDiscountAmount = Convert.ToDouble(reader("LineItemDiscountAmount"))

                            'fix type returned
                            'v8.01.4618 
                            lineItemDiscountType = reader("LineItemDiscountType")
                            ' Builds the label prefix from the ticket number, for example "#42 ".
                            lineId = "#" & reader("TicketId") & " "

                            Dim lineItemInfo As Object

                            ' A type of 0 is labelled fixed and every other value percent; either
                            ' way the printed figure is the discount amount already stored on the
                            ' line.
                            If lineItemDiscountType = 0 Then
                                'fixed - gets the text value for Amount
                                lineItemInfo = lineId & Await _translations.TranStr(eScreenID.MiscText, "FIXED")
                            Else
                                'per repAmount - gets the text value for Percent
                                lineItemInfo = lineId & Await _translations.TranStr(eScreenID.MiscText, "PERCENT")
                            End If

                            lineId = Nothing

                            ' For example, lines of 1.50 and 2.25 give a total of 3.75.
                            dblLineTotal += dblLineItemDiscountAmount

                            rptBuf &= MiniReportFormat.ExpandLineRpt("   " & lineItemInfo, FormatCurrency(dblLineItemDiscountAmount)) & vbCr

                        Loop

                        'total line below
                        rptBuf &= MiniReportFormat.ExpandLineRpt(String.Empty, "==========") & vbCr
                        'display total dollar of discounts 
                        rptBuf &= MiniReportFormat.ExpandLineRpt(String.Empty, FormatCurrency(dblLineTotal))

                        rptBuf &= vbCr
                    End If

                    sqlCmd.Dispose()
                    reader.Close()
                    sqlConnection1.Close()
                    sqlConnection1.Dispose()
                End Using
            End Using

            Return rptBuf
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    'Task 129284
    Private Shared Async Function OrderDiscountsDetailsReport(ByVal includeScheduledOrders As Boolean) As Task(Of String)
        Try
            Dim strSQL As String = String.Empty
            Dim rptBuf As String = String.Empty
            Dim dblRptTotal As Double = 0

            strSQL = "SELECT Tickets.TicketId, DiscountsLog.DiscountId, DiscountsLog.TotalAmount FROM Tickets INNER JOIN DiscountsLog ON Tickets.TicketId = DiscountsLog.TicketId "
            ' Rows whose DiscountId is 88888 are left out of both the detail lines and the total.
            strSQL += " WHERE (Tickets.Void=0) AND (Tickets.Archived=0) And (DiscountsLog.DiscountId<>88888)"
            If Not includeScheduledOrders Then
                strSQL += " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
            End If

            Using sqlConnection1 As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                sqlConnection1.Open()
                Dim sqlCmd As New SqlCommand(strSQL, sqlConnection1)
                Using reader As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()

                    If reader.HasRows Then
                        'run the report
                        'print title centered
                        'print the detail line
                        rptBuf = rptBuf & Environment.NewLine & MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.MiscText, "FIXED DISCOUNTS DETAILS")) & Environment.NewLine

                        Do While Await reader.ReadAsync
                            ' The total adds each row's TotalAmount before that row is formatted,
                            ' so the total matches the printed lines.
                            dblRptTotal += Convert.ToDouble(reader("TotalAmount"))
                            ' Each row makes one awaited name lookup by DiscountId, and the name
                            ' is followed by the ticket number, as in "Name #42".
                            rptBuf = rptBuf & MiniReportFormat.ExpandLineRpt("   " & Await ManagerEndOfDay.DiscountNameFromId(Convert.ToInt32(reader("DiscountId"))) & " #" & Convert.ToString(reader("TicketId")),
                                                                             FormatCurrency(reader("TotalAmount"))) & Environment.NewLine

                        Loop

                        rptBuf &= MiniReportFormat.ExpandLineRpt(String.Empty, "==========") & Environment.NewLine

                        ' The grand total is printed under the separator with no trailing break;
                        ' the break is added on the next line.
                        rptBuf &= MiniReportFormat.ExpandLineRpt(String.Empty, FormatCurrency(dblRptTotal))


                        rptBuf &= Environment.NewLine
                    End If


                    sqlCmd.Dispose()
                    reader.Close()

                    sqlConnection1.Close()
                    sqlConnection1.Dispose()
                End Using
            End Using

            ' Returns an empty string when no discount rows matched.
            Return rptBuf
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try

    End Function


#End Region

End Class
End Namespace
