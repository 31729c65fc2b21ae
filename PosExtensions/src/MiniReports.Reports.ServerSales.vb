' Builds a per-server sales summary from one grouped query over non-voided tickets in the date
' range, which sums subtotal, tax, discount, surcharge, gratuity and delivery charge and counts
' tickets for each UserId. For each server it prints the full name, order count, subtotal, any
' positive extras and discount, tax and a total. The same figures are added to running totals that
' SalesTotalsSummary turns into a closing summary. The include flags and vatTax change only the
' computed totals, never which component lines or component sums are reported.
Imports LormeTia
Imports LormeTia.Enums
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports PosExtensions.Utilities
Imports System.Threading.Tasks
Imports Microsoft.VisualBasic

Partial Public Class MiniReports

    Public Shared Async Function SalesByServer(managerReport As Boolean, strStartDateUS As String, strEndDateUS As String,
    strStartDateLocal As String, strEndDateLocal As String, vatTax As Boolean, ByVal miniReportHeaderText As MiniReportHeaderText, includeGratuities As Boolean,
    includeDeliveryCharges As Boolean, includeSurcharges As Boolean) As Task(Of MiniReportInfo)
        Try
            Dim strMiniReportSQL As String = String.Empty
            Dim intOrderCount As Integer = 0
            Dim dblTotalTaxAmount As Double = 0
            Dim dblTotalDiscount As Double = 0
            Dim dblTotalSurcharge As Double = 0
            Dim dblTotalGratuity As Double = 0
            Dim dblTotalDeliveryCharges As Double = 0
            Dim dblGrandY As Double = 0
            Dim dblAmount As Double = 0
            Dim dblQty As Integer = 0
            Dim dblSubTotal As Double = 0

            Dim br As String = vbCr 'business report

            ' The date heading is printed, and the query filters by date, whatever managerReport
            ' holds.
            br &= Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)

            strMiniReportSQL = "Select Sum([Subtotal]) AS TotalSubtotal, Sum([Tax1]+[Tax2]+[Tax3]) AS TotalTax, Sum([Discount]) AS TotalDiscount,Sum([SurchargeAmount]) AS TotalSurchargeAmount, "
            strMiniReportSQL &= "Sum([GratuityAmount]) AS TotalGratuityAmount,Sum([DeliveryCharge]) AS TotalDeliveryCharge,Count(Tickets.TicketId) AS CountOfTicketId, Tickets.UserId "
            ' Between includes both end points; the US date strings are pasted into the text as
            ' given, so they must already be valid SQL date literals.
            strMiniReportSQL &= "From Tickets Where ((Tickets.Void)=0) And TimeDateStamp Between " & strStartDateUS & " And " & strEndDateUS & " Group BY Tickets.UserId"

            Using sqlConn As New SqlConnection(ConnectionString.ConnString(False))
                sqlConn.Open()

                Using sqlCmd As New SqlCommand(strMiniReportSQL, sqlConn)

                    Using sqlRead As SqlDataReader = Await sqlCmd.ExecuteReaderAsync
                        If sqlRead.HasRows Then
                            Do While Await sqlRead.ReadAsync
                                ' An excluded extra counts as 0 in this server's total only.
                                Dim GratuityAmount As Double = If(includeGratuities, Convert.ToDouble(sqlRead("TotalGratuityAmount")), 0)
                                Dim DeliveryAmount As Double = If(includeDeliveryCharges, Convert.ToDouble(sqlRead("TotalDeliveryCharge")), 0)
                                Dim SurchargeAmount As Double = If(includeSurcharges, Convert.ToDouble(sqlRead("TotalSurchargeAmount")), 0)

                                ' For example, subtotal 200, discount 20, surcharge 10, gratuity
                                ' 15, delivery 5 and tax 16 give 226 with all flags on and no VAT,
                                ' 211 with gratuity excluded, and 195 when vatTax also leaves out
                                ' the tax.
                                dblAmount = Convert.ToDouble(sqlRead("TotalSubtotal")) - Convert.ToDouble(sqlRead("TotalDiscount")) + SurchargeAmount + GratuityAmount + DeliveryAmount

                                If vatTax = False Then
                                    'add tax back into sales numbers for non-VAT report
                                    dblAmount += Convert.ToDouble(sqlRead("TotalTax"))
                                End If

                                ' The grand total sums these per-server totals, so it follows the
                                ' same flags.
                                dblGrandY += dblAmount

                                intOrderCount += Convert.ToInt32(sqlRead("CountOfTicketId"))
                                dblSubTotal += Convert.ToDouble(sqlRead("TotalSubtotal"))
                                ' Component totals take the full column values regardless of the
                                ' flags, so with a flag off the summary's components need not add
                                ' up to its grand total.
                                dblTotalDeliveryCharges += Convert.ToDouble(sqlRead("TotalDeliveryCharge"))
                                dblTotalSurcharge += Convert.ToDouble(sqlRead("TotalSurchargeAmount"))
                                dblTotalGratuity += Convert.ToDouble(sqlRead("TotalGratuityAmount"))
                                dblTotalDiscount += Convert.ToDouble(sqlRead("TotalDiscount"))
                                dblTotalTaxAmount += Convert.ToDouble(sqlRead("TotalTax"))

                                ' Each server block starts with the user's full name centred
                                ' within 40 characters.
                                br &= MiniReportFormat.CenterLineRpt("   " & Await MiscUtilities.UserFullNameFirstLast(Convert.ToInt32(sqlRead("UserId"))), 40) & vbCr

                                br &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Reporting, "ORDER COUNT"), Convert.ToString(sqlRead("CountOfTicketId"))) & vbCr

                                br &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Reporting, "SUBTOTAL"), FormatCurrency(sqlRead("TotalSubtotal"))) & vbCr
                                ' Surcharge, gratuity, delivery and discount lines print only when
                                ' positive, while count, subtotal, tax and total always print.
                                If Convert.ToDouble(sqlRead("TotalSurchargeAmount")) > 0 Then
                                    br &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Reporting, "SURCHARGE"), FormatCurrency(sqlRead("TotalSurchargeAmount"))) & vbCr
                                End If
                                If Convert.ToDouble(sqlRead("TotalGratuityAmount")) > 0 Then
                                    br &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Reporting, "MANDATORY GRATUITY"), FormatCurrency(sqlRead("TotalGratuityAmount"))) & vbCr
                                End If
                                If Convert.ToDouble(sqlRead("TotalDeliveryCharge")) > 0 Then
                                    br &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Reporting, "DELIVERY CHARGE"), FormatCurrency(sqlRead("TotalDeliveryCharge"))) & vbCr
                                End If
                                If Convert.ToDouble(sqlRead("TotalDiscount")) > 0 Then
                                    ' Discount is summed as a positive amount and subtracted
                                    ' above, so the minus sign is only for display.
                                    br &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Reporting, "DISCOUNT"), "-" & FormatCurrency(sqlRead("TotalDiscount"))) & vbCr
                                End If
                                br &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Reporting, "TAX"), FormatCurrency(sqlRead("TotalTax"))) & vbCr
                                br &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.Reporting, "TOTAL"), FormatCurrency(dblAmount)) & vbCr & vbCr
                                dblQty += Convert.ToInt32(sqlRead("CountOfTicketId"))
                            Loop
                            ' The summary is added only when at least one server row was read;
                            ' otherwise the report is just the date heading.
                            br &= Await _miniReportHelpers.SalesTotalsSummary(dblGrandY, intOrderCount, dblSubTotal, dblTotalSurcharge, dblTotalGratuity, dblTotalDeliveryCharges, dblTotalDiscount, dblTotalTaxAmount)
                        End If
                        ' These explicit closes run inside the Using blocks, which dispose the
                        ' same objects again on exit.
                        sqlRead.Close()
                        sqlCmd.Dispose()
                        sqlConn.Close()
                        sqlConn.Dispose()
                    End Using
                End Using
            End Using

            Return New MiniReportInfo With {.Sql = strMiniReportSQL, .ReportText = br}
        Catch ex As Exception
            ' Any exception is logged and Nothing is returned, so callers must check for it before
            ' reading the report.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
