' Builds a per-terminal sales report for a date range from non-void tickets. One aggregate query
' returns a row of sums for each terminal. Each row is formatted as a block of translated, aligned
' lines and added into running grand totals. After the rows, a shared helper appends a summary
' built from those totals. The SQL and the finished text are returned together, and any exception
' is logged and yields Nothing.
Imports Microsoft.VisualBasic

Partial Public Class MiniReports

    ''' <summary>
    ''' The three include flags change only each station's TOTAL and the grand sales figure; the
    ''' printed component lines and the component grand totals always use the raw sums. When vatTax
    ''' is True, tax is left out of TOTAL.
    ''' </summary>
    Public Shared Async Function SalesByPosStation(ByVal managerReport As Boolean, ByVal strStartDateUS As String, ByVal strEndDateUS As String, ByVal strStartDateLocal As String, ByVal strEndDateLocal As String, ByVal vatTax As Boolean, ByVal miniReportHeaderText As LormeTia.MiniReportHeaderText, ByVal includeGratuities As Boolean, ByVal includeDeliveryCharges As Boolean, ByVal includeSurcharges As Boolean) As Task(Of LormeTia.MiniReportInfo)
        Try
            Dim strSQL As String = String.Empty
            ' The report starts with a carriage return, and each line after it ends with vbCr
            ' rather than a CR-LF pair.
            Dim strReportText As String = vbCr
            Dim rsRpt As SqlClient.SqlDataReader
            Dim dblTotalSales As Double = 0
            Dim dblFinalSales As Double = 0
            Dim iTotalCount As Integer = 0
            Dim dblTotalSubtotal As Double = 0
            Dim dblTotalDeliveryCharge As Double = 0
            Dim dblTotalSurcharge As Double = 0
            Dim dblTotalGratuity As Double = 0
            Dim dblTotalDiscount As Double = 0
            Dim dblTotalTax As Double = 0
            Dim dblGratuityAmount As Double = 0
            Dim dblDeliveryCharge As Double = 0
            Dim dblSurchargeAmount As Double = 0

            ' The local-format dates are used only for this printed header; the query filters on
            ' the US-format strings.
            strReportText = strReportText & Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)

            strSQL = "SELECT Sum([Subtotal]) AS TotalSubtotal, Sum([Tax1]+[Tax2]+[Tax3]) AS TotalTax, Sum([Discount]) AS TotalDiscount," &
                                "Sum([SurchargeAmount]) AS TotalSurchargeAmount, " &
                                "Sum([GratuityAmount]) AS TotalGratuityAmount,Sum([DeliveryCharge]) AS TotalDeliveryCharge," &
                                "Count(Tickets.TicketId) AS CountOfTicketId, Tickets.TerminalId "
            ' BETWEEN includes both ends, so tickets stamped exactly at either bound are counted.
            strSQL = strSQL & "FROM Tickets WHERE Tickets.Void = 0  And TimeDateStamp Between @StartDate And @EndDate"
            ' Each result row is one terminal; with no ORDER BY, stations print in whatever order
            ' the server returns them.
            strSQL = strSQL & " GROUP BY Tickets.TerminalId; "
            strSQL = strSQL & String.Empty

            Using con As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                con.Open()
                Using cmd As New SqlClient.SqlCommand(strSQL, con)
                    cmd.Parameters.AddWithValue("@StartDate", strStartDateUS)
                    cmd.Parameters.AddWithValue("@EndDate", strEndDateUS)
                    rsRpt = Await cmd.ExecuteReaderAsync
                    ' With no matching tickets, neither station blocks nor the summary are added,
                    ' so the report holds only the date range.
                    If rsRpt.HasRows = True Then   '=========================================
                        Do While Await rsRpt.ReadAsync = True
                            'does not include tax,gratuities
                            dblGratuityAmount = If(includeGratuities, CDbl(rsRpt("TotalGratuityAmount")), 0)
                            dblDeliveryCharge = If(includeDeliveryCharges, CDbl(rsRpt("TotalDeliveryCharge")), 0)
                            dblSurchargeAmount = If(includeSurcharges, CDbl(rsRpt("TotalSurchargeAmount")), 0)

                            ' Worked example: subtotal 100, discount 10, surcharge 5 (included),
                            ' gratuity 4 (excluded), delivery 3 (included) gives 100 - 10 + 5 + 0
                            ' + 3 = 98; with vatTax False and tax 8, TOTAL is 106.
                            dblFinalSales = CDbl(rsRpt("TotalSubtotal")) - CDbl(rsRpt("TotalDiscount")) + dblSurchargeAmount + dblGratuityAmount + dblDeliveryCharge
                            If vatTax = False Then
                                dblFinalSales = dblFinalSales + CDbl(rsRpt("TotalTax"))
                            End If
                            dblTotalSales = dblTotalSales + dblFinalSales
                            iTotalCount = iTotalCount + CInt(rsRpt("CountOfTicketId"))

                            ' These grand totals are added whatever the include flags say, so the
                            ' summary's components may not add up to dblTotalSales.
                            dblTotalSubtotal = dblTotalSubtotal + CDbl(rsRpt("TotalSubtotal"))
                            dblTotalDeliveryCharge = dblTotalDeliveryCharge + CDbl(rsRpt("TotalDeliveryCharge"))
                            dblTotalSurcharge = dblTotalSurcharge + CDbl(rsRpt("TotalSurchargeAmount"))
                            dblTotalGratuity = dblTotalGratuity + CDbl(rsRpt("TotalGratuityAmount"))
                            dblTotalDiscount = dblTotalDiscount + CDbl(rsRpt("TotalDiscount"))
                            dblTotalTax = dblTotalTax + CDbl(rsRpt("TotalTax"))

                            ' The station header is centred within 40 characters; every label is
                            ' translated as it is written.
                            strReportText = strReportText & MiniReportFormat.CenterLineRpt("   " & Await _translations.TranStr(LormeTia.Enums.eScreenID.MiniReportsForm, "STATION") & " " & rsRpt("TerminalId").ToString(), 40) & vbCr

                            strReportText = strReportText & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(LormeTia.Enums.eScreenID.MiniReportsForm, "ORDER COUNT"), CStr(rsRpt("CountOfTicketId"))) & vbCr
                            strReportText = strReportText & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(LormeTia.Enums.eScreenID.MiniReportsForm, "SUBTOTAL"), FormatCurrency(rsRpt("TotalSubtotal"))) & vbCr
                            ' Surcharge, gratuity, delivery and discount lines appear only when
                            ' positive, while order count, subtotal, tax and TOTAL are always
                            ' printed.
                            If CDbl(rsRpt("TotalSurchargeAmount")) > 0 Then
                                strReportText = strReportText & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(LormeTia.Enums.eScreenID.MiniReportsForm, "SURCHARGE"), FormatCurrency(rsRpt("TotalSurchargeAmount"))) & vbCr
                            End If
                            If CDbl(rsRpt("TotalGratuityAmount")) > 0 Then
                                strReportText = strReportText & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(LormeTia.Enums.eScreenID.MiniReportsForm, "GRATUITY"), FormatCurrency(rsRpt("TotalGratuityAmount"))) & vbCr
                            End If
                            If CDbl(rsRpt("TotalDeliveryCharge")) > 0 Then
                                strReportText = strReportText & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(LormeTia.Enums.eScreenID.MiniReportsForm, "DELIVERY CHARGE"), FormatCurrency(rsRpt("TotalDeliveryCharge"))) & vbCr
                            End If
                            If CDbl(rsRpt("TotalDiscount")) > 0 Then
                                ' The discount is shown with a leading minus sign because it is
                                ' subtracted in TOTAL.
                                strReportText = strReportText & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(LormeTia.Enums.eScreenID.MiniReportsForm, "DISCOUNT"), "-" & FormatCurrency(rsRpt("TotalDiscount"))) & vbCr
                            End If
                            strReportText = strReportText & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(LormeTia.Enums.eScreenID.MiniReportsForm, "TAX"), FormatCurrency(rsRpt("TotalTax"))) & vbCr
                            ' The second vbCr leaves a blank line between station blocks.
                            strReportText = strReportText & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(LormeTia.Enums.eScreenID.MiniReportsForm, "TOTAL"), FormatCurrency(dblFinalSales)) & vbCr & vbCr
                        Loop
                        ' The summary is appended once, after every row has been read, so it gets
                        ' the complete grand totals.
                        strReportText = strReportText & Await _miniReportHelpers.SalesTotalsSummary(dblTotalSales, iTotalCount, dblTotalSubtotal, dblTotalSurcharge, dblTotalGratuity,
                                                                                                dblTotalDeliveryCharge, dblTotalDiscount, dblTotalTax)
                    End If 'rsRpt.HasRows = True  '=========================================
                    ' The reader is not in a Using block, so it is closed here; the Using blocks
                    ' still dispose the command and connection when they exit.
                    rsRpt.Close()
                    cmd.Dispose()
                    con.Close()
                    con.Dispose()
                End Using
            End Using

            ' The returned Sql holds the parameter names, not the date values.
            Return New LormeTia.MiniReportInfo With {.Sql = strSQL, .ReportText = strReportText}
        Catch ex As Exception
            ' On any failure, the error is logged and Nothing is returned, so callers must check
            ' for Nothing before reading the report.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
