' Lists each line-item discount on non-void tickets. One query returns every ticket line with a
' positive discount value. Each row prints its order number and order type, server, item, discount
' type, percent value and amount. The amounts add up to a report total printed between dashed
' lines, and an empty result prints a "none found" message instead. Manager mode uses unarchived
' tickets in place of the date range. A failure is logged and Nothing is returned.
Option Explicit On
Option Infer Off
Option Strict On

Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports PosExtensions.Utilities

Partial Public Class MiniReports
    Public Shared Async Function LineItemDiscounts(ByVal managerReport As Boolean,
                                                   ByVal strStartDateUS As String,
                                                   ByVal strEndDateUS As String,
                                                   ByVal strStartDateLocal As String,
                                                   ByVal strEndDateLocal As String,
                                                   ByVal VatTax As Boolean,
                                                   ByVal MiniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)

        ' These are declared before the Try so the Finally can still reach whatever was opened
        ' before a failure.
        Dim sdr As SqlClient.SqlDataReader = Nothing
        Dim cmd As SqlClient.SqlCommand = Nothing
        Dim cn As SqlClient.SqlConnection = Nothing
        Try
            Dim sql As String = String.Empty
            Dim strRpt As String = vbCr
            Dim LineItemDiscountTotal As Double = 0

            sql = "Select Tickets.TicketId, Tickets.UserId, Tickets.OrderTypeId, TicketDetails.ItemName, TicketDetails.LineItemDiscountAmount, TicketDetails.LineItemDiscountValue, TicketDetails.LineItemDiscountType "
            sql &= "From Tickets Inner Join TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "
            sql &= "Where (TicketDetails.LineItemDiscountValue > 0) And (Void = 0) "

            If managerReport = False Then
                strRpt &= Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)
                ' Both bounds are inclusive, and they come from the parameters added below, which
                ' only this branch uses.
                sql &= "And (Tickets.TimeDateStamp >= @StartDate And Tickets.TimeDateStamp <= @EndDate)"
            Else
                sql &= "And (Tickets.Archived = 0)"
            End If

            'if showing Vat Tax report is 18% VAT tax total.  We do not want this factored 
            'into the Orders taxes.
            If VatTax Then
                sql = sql.Replace(" +[Tax1]+[Tax2]+[Tax3]", String.Empty)
            End If

            cn = New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            cn.Open()
            cmd = New SqlClient.SqlCommand(sql, cn)
            If managerReport = False Then
                ' The dates are parsed with en-US culture, so month comes before day whatever the
                ' machine culture is; text that cannot be parsed throws, and the report returns
                ' Nothing.
                cmd.Parameters.AddWithValue("@StartDate", Date.Parse(CStr(DateParameterValue(strStartDateUS)), Globalization.CultureInfo.GetCultureInfo("en-US")))
                cmd.Parameters.AddWithValue("@EndDate", Date.Parse(CStr(DateParameterValue(strEndDateUS)), Globalization.CultureInfo.GetCultureInfo("en-US")))
            End If

            sdr = Await cmd.ExecuteReaderAsync

            If sdr.HasRows Then

                Do While Await sdr.ReadAsync
                    ' The total adds the stored discount amount, not the value, so a percent
                    ' discount contributes its money amount.
                    LineItemDiscountTotal += Convert.ToDouble(sdr("LineItemDiscountAmount"))

                    strRpt &= vbCr & ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "ORDER") & "# " & Convert.ToString(sdr("TicketId")), Await _miniReportHelpers.GetOrderTypeNameFromID(Convert.ToInt32(sdr("OrderTypeId"))))
                    strRpt &= vbCr & ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "SERVER") & ":", Await PosExtensions.Utilities.MiscUtilities.UserFirstLastInitial(Convert.ToInt32(sdr("UserId"))))

                    ' A null item name drops the ITEM line, but the row still prints and still
                    ' counts in the total.
                    If PosExtensions.Common.DbHelpers.IsDBNullStd(sdr("ItemName")) = False Then
                        strRpt &= vbCr & ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "ITEM") & ":", Left(Convert.ToString(sdr("ItemName")), 20))
                    End If

                    ' Type 1 prints as PERCENT, and any other value prints as FIXED.
                    strRpt &= vbCr & ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "TYPE") & ":", If(Convert.ToInt32(sdr("LineItemDiscountType")) = 1, Await _translations.TranStr(eScreenID.Orders, "PERCENT"), Await _translations.TranStr(eScreenID.Orders, "FIXED")))

                    If Convert.ToInt32(sdr("LineItemDiscountType")) = 1 Then
                        ' Only percent discounts show the raw value with a % sign; fixed discounts
                        ' show just the amount below.
                        strRpt &= vbCr & ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "VALUE") & ":", Convert.ToString(sdr("LineItemDiscountValue")) & "%")
                    End If

                    strRpt &= vbCr & ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "AMOUNT") & ":", FormatCurrency(sdr("LineItemDiscountAmount"))) & vbCr
                Loop

                ' The footer needs a positive total, so rows whose amounts sum to zero print
                ' neither a footer nor the "none found" message.
                If LineItemDiscountTotal > 0 Then

                    strRpt &= vbCr & DashedLineRpt() & vbCr
                    strRpt &= ExpandLineRpt("     " & Await _translations.TranStr(eScreenID.Orders, "REPORT TOTAL"), FormatCurrency(LineItemDiscountTotal)) & vbCr
                    strRpt &= DashedLineRpt() & vbCr
                End If

            Else
                ' The "none found" message prints only when the query returned no rows at all.
                strRpt &= vbCr & CenterLineRpt(Await _translations.TranStr(eScreenID.Orders, "NO LINE ITEM DISCOUNTS FOUND"), 40)
            End If

            sdr.Close()
            cmd.Dispose()
            cn.Close()
            cn.Dispose()

            strRpt &= vbCr
            Return New MiniReportInfo With {
                .Sql = sql,
                .ReportText = strRpt
            }

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        Finally
            ' The reader, command and connection are released on every path, including when the
            ' query or a conversion throws before the cleanup above.
            If sdr IsNot Nothing Then sdr.Close()
            If cmd IsNot Nothing Then cmd.Dispose()
            If cn IsNot Nothing Then cn.Dispose()
        End Try
    End Function
End Class
