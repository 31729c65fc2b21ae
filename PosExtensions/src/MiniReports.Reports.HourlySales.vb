' Builds a per-hour sales mini report. One SQL query sums the columns of non-void tickets within
' the date range, grouped by the hour of TimeDateStamp. Each returned hour becomes a printed block
' of ticket count, amounts, tax and a computed total. Running sums across the hours go to
' _miniReportHelpers.SalesTotalsSummary, which appends the closing totals after the last hour. The
' include flags and vatTax change only how each hour's TOTAL and the grand total are computed. The
' result carries both the SQL text and the report text, or Nothing after a logged failure.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Partial Public Class MiniReports

#Region "SalesByHour"

    Public Shared Async Function SalesByHour(ByVal managerReport As Boolean, ByVal strStartDateUS As String, ByVal strEndDateUS As String, ByVal strStartDateLocal As String, ByVal strEndDateLocal As String, ByVal vatTax As Boolean, ByVal miniReportHeaderText As MiniReportHeaderText, ByVal includeGratuities As Boolean, ByVal includeDeliveryCharges As Boolean, ByVal includeSurcharges As Boolean) As Task(Of MiniReportInfo)
        Try
            Dim sql As String = String.Empty
            ' The report uses vbCr as its line break throughout, and it starts with one blank line
            ' before the date range.
            Dim reportText As String = vbCr
            ' grandtotal sums each hour's computed total, while the Subtotal variables below sum
            ' raw columns for the closing summary.
            Dim grandtotal As Double = 0
            Dim subTotal As Double = 0
            Dim countOfTicketId As Integer = 0
            Dim subTotalSubtotal As Double = 0
            Dim deliveryChargeSubtotal As Double = 0
            Dim surchargeAmountSubtotal As Double = 0
            Dim gratuityAmountSubtotal As Double = 0
            Dim discountSubtotal As Double = 0
            Dim taxSubtotal As Double = 0

            reportText &= Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)

            sql = "SELECT Hour([TimeDateStamp]) AS SalesByHour, Sum([Subtotal]) AS TotalSubtotal, Sum([Tax1]+[Tax2]+[Tax3]) AS TotalTax, "
            sql &= "Sum([Discount]) AS TotalDiscount,Sum([SurchargeAmount]) AS TotalSurchargeAmount, Sum([GratuityAmount]) AS TotalGratuityAmount, "
            sql &= "Sum([DeliveryCharge]) AS TotalDeliveryCharge, Count(Tickets.TicketId) AS CountOfTicketId "
            sql &= "FROM Tickets WHERE (((Tickets.Void)=0) "
            ' The date strings go into the SQL as they stand, so they must already be complete SQL
            ' date literals; Between includes both ends.
            sql &= "And TimeDateStamp Between " & strStartDateUS & " And " & strEndDateUS
            sql &= " ) GROUP BY Hour([TimeDateStamp]) Order By Hour([TimeDateStamp])"

            ' Replace rewrites every Hour([TimeDateStamp]) in the select, group by and order by
            ' into the same datepart form, so the grouping matches the selected hour.
            sql = sql.Replace("Hour([TimeDateStamp])", "datepart(""hh"",[TimeDateStamp])")

            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()

                Using cmd As New SqlCommand(sql, cn)
                    Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync
                        ' With no rows the report holds only the date range: no hour blocks and no
                        ' closing summary.
                        If dr.HasRows Then

                            Do While Await dr.ReadAsync()

                                ' An excluded charge counts as 0 in this hour's total only.
                                Dim gratuityAmount As Double = If(includeGratuities = True, Convert.ToDouble(dr("TotalGratuityAmount")), 0)
                                Dim deliveryCharge As Double = If(includeDeliveryCharges = True, Convert.ToDouble(dr("TotalDeliveryCharge")), 0)
                                Dim surchargeAmount As Double = If(includeSurcharges = True, Convert.ToDouble(dr("TotalSurchargeAmount")), 0)

                                ' Example: subtotal 100, discount 10, surcharge 5, gratuities
                                ' excluded and delivery 3 give 100 - 10 + 5 + 0 + 3 = 98; with
                                ' vatTax False and tax 8 the total becomes 106.
                                subTotal = Convert.ToDouble(dr("TotalSubtotal")) - Convert.ToDouble(dr("TotalDiscount")) + surchargeAmount + gratuityAmount + deliveryCharge
                                ' When vatTax is True the tax line still prints, but the tax is
                                ' not added to the total.
                                If vatTax = False Then
                                    subTotal = subTotal + Convert.ToDouble(dr("TotalTax"))
                                End If

                                grandtotal = grandtotal + subTotal
                                countOfTicketId = countOfTicketId + Convert.ToInt32(dr("CountOfTicketId"))
                                ' These sums ignore the include flags, so the summary's category
                                ' figures include charges that the grand total may have left out.
                                subTotalSubtotal = subTotalSubtotal + Convert.ToDouble(dr("TotalSubtotal"))
                                deliveryChargeSubtotal = deliveryChargeSubtotal + Convert.ToDouble(dr("TotalDeliveryCharge"))
                                surchargeAmountSubtotal = surchargeAmountSubtotal + Convert.ToDouble(dr("TotalSurchargeAmount"))
                                gratuityAmountSubtotal = gratuityAmountSubtotal + Convert.ToDouble(dr("TotalGratuityAmount"))
                                discountSubtotal = discountSubtotal + Convert.ToDouble(dr("TotalDiscount"))
                                taxSubtotal = taxSubtotal + Convert.ToDouble(dr("TotalTax"))

                                ' The hour heading is centred in 40 columns, and HourToString
                                ' turns the datepart hour number into its text.
                                reportText &= MiniReportFormat.CenterLineRpt("   " & _miniReportHelpers.HourToString(Convert.ToInt32(dr("SalesByHour"))), 40) & vbCr

                                reportText &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Popups, "ORDER COUNT"), Convert.ToString(dr("CountOfTicketId"))) & vbCr

                                reportText &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Popups, "SUBTOTAL"), FormatCurrency(dr("TotalSubtotal"))) & vbCr

                                ' Surcharge, gratuity, delivery and discount lines print only when
                                ' positive, and they show raw amounts even when excluded from
                                ' TOTAL; the tax line always prints.
                                If Convert.ToDouble(dr("TotalSurchargeAmount")) > 0 Then
                                    reportText &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Popups, "SURCHARGE"), FormatCurrency(dr("TotalSurchargeAmount"))) & vbCr
                                End If
                                If Convert.ToDouble(dr("TotalGratuityAmount")) > 0 Then
                                    reportText &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Popups, "GRATUITY"), FormatCurrency(dr("TotalGratuityAmount"))) & vbCr
                                End If
                                If Convert.ToDouble(dr("TotalDeliveryCharge")) > 0 Then
                                    reportText &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Popups, "DELIVERY CHARGE"), FormatCurrency(dr("TotalDeliveryCharge"))) & vbCr
                                End If
                                If Convert.ToDouble(dr("TotalDiscount")) > 0 Then
                                    ' The discount shows a leading minus because it is subtracted
                                    ' in the total.
                                    reportText &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Popups, "DISCOUNT"), "-" & FormatCurrency(dr("TotalDiscount"))) & vbCr
                                End If
                                reportText &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Popups, "TAX"), FormatCurrency(dr("TotalTax"))) & vbCr

                                ' TOTAL prints this hour's computed subTotal, and the extra break
                                ' leaves a blank line between hour blocks.
                                reportText &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Popups, "TOTAL"), FormatCurrency(subTotal)) & vbCr & vbCr
                            Loop

                            ' The summary is appended once, after the last hour, and only when
                            ' rows came back.
                            reportText &= Await _miniReportHelpers.SalesTotalsSummary(grandtotal, countOfTicketId, subTotalSubtotal, surchargeAmountSubtotal, gratuityAmountSubtotal, deliveryChargeSubtotal, discountSubtotal, taxSubtotal)
                        End If
                        dr.Close()
                    End Using
                    cmd.Dispose()
                End Using
                cn.Close()
                cn.Dispose()
            End Using
            Return New MiniReportInfo With {.Sql = sql, .ReportText = reportText}
        Catch ex As Exception
            ' Any failure is logged and Nothing returned, including a null column that Convert
            ' cannot turn into a number, so callers must check for Nothing.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

#End Region

End Class
