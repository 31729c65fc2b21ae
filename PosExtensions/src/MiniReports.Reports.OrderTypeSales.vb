' Builds a plain-text report of non-voided ticket sales grouped by order type over a date range.
' One SQL query sums the money columns and counts tickets per order type, and each result row
' becomes a block of translated, aligned lines. Each row's figures are also added to running
' totals, which go to a shared summary helper whose output follows the blocks. The result holds
' both the SQL text and the report text. Any exception is logged and the function returns Nothing.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Partial Public Class MiniReports

    ''' <summary>
    ''' The US-format dates filter the query and the local-format dates are only displayed. The
    ''' three include flags change only the computed TOTAL lines, not which amount lines are
    ''' printed.
    ''' </summary>
    Public Shared Async Function SalesByOrderType(ByVal managerReport As Boolean, ByVal strStartDateUS As String, ByVal strEndDateUS As String, ByVal strStartDateLocal As String, ByVal strEndDateLocal As String, ByVal vatTax As Boolean, MiniReportHeaderText As MiniReportHeaderText, ByVal includeGratuities As Boolean, ByVal includeDeliveryCharges As Boolean, ByVal includeSurcharges As Boolean) As Task(Of MiniReportInfo)
        Try
            Dim stbData As String
            Dim strSql As String = String.Empty
            ' Chr(13) is a carriage return alone, so every line break in the report text is a
            ' single CR character.
            Dim strCrLf As String = Chr(13)
            Dim dblSubtotal As Double = 0
            Dim intCountOfTicketId As Integer = 0
            Dim dblItemSubtotal As Double = 0
            Dim dblTotalDeliveryCharge As Double = 0
            Dim dblTotalSurcharge As Double = 0
            Dim dblTotalGratuity As Double = 0
            Dim dblTotalDiscount As Double = 0
            Dim dblTotalTax As Double = 0
            Dim dblRowTotal As Double = 0
            ' The report text always starts with a line break, followed by the date range printed
            ' from the local-format dates.
            stbData = strCrLf & Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)
            ' Tax is the sum of three tax columns. The inner join drops tickets whose OrderTypeId
            ' has no match in OrderTypes. Grouping is by the order type's name, so two types with
            ' the same name merge into one block.
            strSql = "SELECT Sum([Subtotal]) AS TotalSubtotal, Sum([Tax1]+[Tax2]+[Tax3]) AS TotalTax, Sum([Discount]) AS TotalDiscount," &
                        "Sum(Tickets.SurchargeAmount) AS TotalSurchargeAmount, " &
                        "Sum(Tickets.GratuityAmount) AS TotalGratuityAmount," &
                        "Sum([DeliveryCharge]) AS TotalDeliveryCharge," &
                        "Count(Tickets.TicketId) AS CountOfTicketId, OrderTypes.OrderType " &
                        "FROM OrderTypes INNER JOIN Tickets ON OrderTypes.OrderTypeId = Tickets.OrderTypeId WHERE (Tickets.Void=0) "
            ' BETWEEN includes both ends of the range. The dates are passed as parameters rather
            ' than concatenated into the SQL text.
            strSql &= "And (TimeDateStamp Between @StartDate And @EndDate)"
            strSql &= " GROUP BY OrderTypes.OrderType Order By OrderTypes.OrderType"

            Using connection As New SqlConnection(ConnectionString.ConnString(False))
                connection.Open()
                Using cmd As New SqlCommand(strSql, connection)
                    cmd.Parameters.AddWithValue("@StartDate", strStartDateUS)
                    cmd.Parameters.AddWithValue("@EndDate", strEndDateUS)
                    Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync
                        ' With no rows at all, only a centered NONE line is written and no totals
                        ' summary is appended.
                        If dr.HasRows = True Then
                            Do While Await dr.ReadAsync
                                If dr.HasRows = True Then
                                    Dim dblRowGratuity As Double = 0
                                    If includeGratuities = True Then
                                        dblRowGratuity = CDbl(dr("TotalGratuityAmount"))
                                    End If
                                    Dim dblRowDeliveryCharge As Double = 0
                                    If includeDeliveryCharges = True Then
                                        dblRowDeliveryCharge = CDbl(dr("TotalDeliveryCharge"))
                                    End If
                                    Dim dblRowSurcharge As Double = 0
                                    If includeSurcharges = True Then
                                        dblRowSurcharge = CDbl(dr("TotalSurchargeAmount"))
                                    End If
                                    ' Row total is subtotal minus discount, plus each optional
                                    ' charge whose flag is set. For example, subtotal 100,
                                    ' discount 10, surcharge 5 (included) and gratuity 8
                                    ' (excluded) give 95. Non-VAT tax of 7 then makes it 102.
                                    dblRowTotal = CDbl(dr("TotalSubtotal")) - CDbl(dr("TotalDiscount")) + dblRowSurcharge + dblRowGratuity + dblRowDeliveryCharge
                                    ' When vatTax is True the row's tax is left out of its total,
                                    ' though the TAX line still prints it.
                                    If vatTax = True Then
                                        'leave out tax
                                    Else
                                        dblRowTotal += CDbl(dr("TotalTax"))
                                    End If
                                    ' dblSubtotal sums the flag-adjusted row totals, while the
                                    ' category totals below always add the raw amounts whatever
                                    ' the include flags say.
                                    dblSubtotal += dblRowTotal
                                    intCountOfTicketId += CInt(dr("CountOfTicketId"))
                                    dblItemSubtotal += CDbl(dr("TotalSubtotal"))
                                    dblTotalDeliveryCharge += CDbl(dr("TotalDeliveryCharge"))
                                    dblTotalSurcharge += CDbl(dr("TotalSurchargeAmount"))
                                    dblTotalGratuity += CDbl(dr("TotalGratuityAmount"))
                                    dblTotalDiscount += CDbl(dr("TotalDiscount"))
                                    dblTotalTax += CDbl(dr("TotalTax"))
                                    ' The order type name is centered in a 40-character line to
                                    ' head its block.
                                    stbData &= MiniReportFormat.CenterLineRpt("   " & CStr(dr("OrderType")), 40) & strCrLf
                                    stbData &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReportsControl, "ORDER COUNT"), Convert.ToString(dr("CountOfTicketId"))) & strCrLf
                                    stbData &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReportsControl, "SUBTOTAL"), FormatCurrency(CDbl(dr("TotalSubtotal")))) & strCrLf
                                    ' Surcharge, gratuity, delivery and discount lines appear only
                                    ' when the amount is positive, whatever the include flags.
                                    ' Order count, subtotal, tax and total always print.
                                    If CDbl(dr("TotalSurchargeAmount")) > 0 Then
                                        stbData &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReportsControl, "SURCHARGE"), FormatCurrency(CDbl(dr("TotalSurchargeAmount")))) & strCrLf
                                    End If
                                    If CDbl(dr("TotalGratuityAmount")) > 0 Then
                                        stbData &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReportsControl, "GRATUITY"), FormatCurrency(CDbl(dr("TotalGratuityAmount")))) & strCrLf
                                    End If
                                    If CDbl(dr("TotalDeliveryCharge")) > 0 Then
                                        stbData &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReportsControl, "DELIVERY CHARGE"), FormatCurrency(CDbl(dr("TotalDeliveryCharge")))) & strCrLf
                                    End If
                                    If CDbl(dr("TotalDiscount")) > 0 Then
                                        ' Discount is shown with a leading minus because it was
                                        ' subtracted from the row total.
                                        stbData &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReportsControl, "DISCOUNT"), "-" & FormatCurrency(CDbl(dr("TotalDiscount")))) & strCrLf
                                    End If
                                    stbData &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReportsControl, "TAX"), FormatCurrency(CDbl(dr("TotalTax")))) & strCrLf
                                    ' The extra line break leaves a blank line between order type
                                    ' blocks.
                                    stbData &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MiniReportsControl, "TOTAL"), FormatCurrency(dblRowTotal)) & strCrLf & strCrLf
                                Else
                                    stbData &= MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.MiniReportsControl, "NONE"), 40) & strCrLf
                                End If
                            Loop
                            ' Arguments go positionally, so their order must match the helper's
                            ' parameters: grand total first, then ticket count, item subtotal,
                            ' surcharge, gratuity, delivery charge, discount and tax.
                            stbData &= Await _miniReportHelpers.SalesTotalsSummary(dblSubtotal, intCountOfTicketId, dblItemSubtotal, dblTotalSurcharge, dblTotalGratuity, dblTotalDeliveryCharge, dblTotalDiscount, dblTotalTax)
                            stbData &= strCrLf & strCrLf
                        Else
                            stbData &= MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.MiniReportsControl, "NONE"), 40) & strCrLf
                        End If
                        dr.Close()
                        cmd.Dispose()
                        connection.Close()
                        connection.Dispose()
                    End Using
                End Using
            End Using
            ' The SQL text is returned with the report, so callers see the query behind the
            ' figures.
            Return New MiniReportInfo With {.Sql = strSql, .ReportText = stbData}
        Catch ex As Exception
            ' Failures surface only through the error log and a Nothing result, so callers must
            ' check for Nothing.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
