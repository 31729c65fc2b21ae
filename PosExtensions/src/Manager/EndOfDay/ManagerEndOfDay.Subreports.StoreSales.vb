' Builds three end-of-day text subreports from the Tickets table: sales grouped by store, total
' delivery charges and total gratuities. Each method assembles a SQL string that skips void and
' archived tickets and, when scheduled orders are excluded, delayed tickets that are not yet
' settled. It then runs the query on its own connection and formats the lines with
' MiniReportFormat under a translated heading. Each method returns an empty string when there is
' nothing to show, or when an exception occurs, which is logged first.
Imports SettingsHelpers
Imports LormeTia
Imports SettingsHelpers.LoginSession
Imports LormeTia.Enums
Imports System.Data.SqlClient
Imports PosExtensions.Manager.TickerHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.Common

Namespace Manager.EndOfDay
    Partial Public Class ManagerEndOfDay
        ''' <summary>
        ''' Returns one line per store, with its ticket count and total, followed by a grand total.
        ''' vatTax drops the three tax columns from each ticket's amount, and includeGratuities
        ''' keeps the gratuity column in it.
        ''' </summary>
        Private Shared Async Function RptEndOfDaySalesByStore(ByVal vatTax As Boolean, ByVal includeScheduledOrders As Boolean, ByVal includeGratuities As Boolean) As Task(Of String)
            Try
                Dim sqlStm As String
                Dim TotalSales As Double = 0
                Dim totalSaleString As String = String.Empty
                ' Maps StoreId to StoreName, so the grouped query rows can be labelled without a
                ' join.
                Dim storeSales As New List(Of DescriptionStringValuePair)
                Using dbx As New AppDBContext
                    For Each row In dbx.CallCenterStores
                        storeSales.Add(New DescriptionStringValuePair With {.Description = row.StoreName, .Value = row.StoreId})
                    Next
                End Using
                ' Per-ticket amount is Subtotal plus the three taxes, minus Discount, plus
                ' surcharge, delivery charge and gratuity, summed per StoreId.
                sqlStm = "SELECT Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]-[Discount]+[SurchargeAmount]+[DeliveryCharge]+[GratuityAmount]) AS TotalSales, "
                sqlStm += "Count(Tickets.TicketId) AS CountOfTicketId, Tickets.StoreId "
                sqlStm += "FROM Tickets WHERE (Tickets.Void=0) AND (Tickets.Archived=0) "
                If (includeScheduledOrders = False) Then
                    ' A ticket counts if it is not delayed, or if it is delayed but already
                    ' settled; unsettled scheduled orders are left out.
                    sqlStm += " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
                End If
                sqlStm += "GROUP BY Tickets.StoreId "

                If Not includeGratuities Then
                    ' This textual Replace only works while the expression above contains exactly
                    ' "+[GratuityAmount]"; rewording that column breaks the toggle without any
                    ' error.
                    sqlStm = sqlStm.Replace("+[GratuityAmount]", "")
                End If

                If vatTax Then
                    ' Same textual removal: with vatTax the total becomes
                    ' Subtotal-Discount+SurchargeAmount+DeliveryCharge(+GratuityAmount).
                    sqlStm = sqlStm.Replace("+[Tax1]+[Tax2]+[Tax3]", "")
                End If

                Using cn As New SqlConnection(ConnectionString.ConnString(False)), cm As New SqlCommand(sqlStm, cn)
                    cn.Open()
                    Using dR As SqlDataReader = Await cm.ExecuteReaderAsync
                        ' No matching tickets means no rows, so the method returns an empty string
                        ' with no heading.
                        If dR.HasRows Then
                            totalSaleString += vbCr
                            totalSaleString += MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.EndOfDay, "SALES BY STORE")) + vbCr
                            Do While Await dR.ReadAsync
                                ' Running grand total across stores; for example, rows of 100.50
                                ' and 49.50 give 150.00 on the last line.
                                TotalSales += Convert.ToDouble(dR("TotalSales"))
                                ' Late-bound comparison against each store's Value; a StoreId
                                ' missing from CallCenterStores gives Nothing, so the line shows
                                ' only the count in brackets.
                                Dim storeName As String = storeSales.Where(Function(p) p.Value = dR("StoreId")).Select(Function(x) x.Description).FirstOrDefault
                                totalSaleString += MiniReportFormat.ExpandLineRpt("    " & storeName & " (" & Convert.ToInt32(dR("CountOfTicketId")) & ")", FormatCurrency(dR("TotalSales"))) + vbCr
                            Loop

                            ' Separator, then the grand total right-aligned under the per-store
                            ' amounts.
                            totalSaleString += MiniReportFormat.ExpandLineRpt("", "==========") + vbCr
                            totalSaleString += MiniReportFormat.ExpandLineRpt("", FormatCurrency(TotalSales))
                            totalSaleString += vbCr
                        End If
                        cm.Dispose()
                        dR.Close()
                        cn.Close()
                        cn.Dispose()
                    End Using
                End Using
                Return totalSaleString
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function
        ''' <summary>
        ''' Returns a "DELIVERY CHARGES" section with one total line, using the same ticket filter
        ''' as the store sales report.
        ''' </summary>
        Private Shared Async Function DeliveryChargesReport(ByVal includeScheduledOrders As Boolean) As Task(Of String)
            Try
                Dim strSql As String
                Dim delChargesString As String = String.Empty
                Dim mySum As Double = 0
                strSql = "SELECT Sum(DeliveryCharge) As SumOfDeliveryCharges FROM Tickets "
                strSql += " WHERE (Tickets.Void=0) AND (Tickets.Archived=0)"
                If (includeScheduledOrders = False) Then
                    strSql += " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
                End If
                Using _conn As New SqlConnection(ConnectionString.ConnString(False))
                    _conn.Open()
                    Dim cmd As New SqlCommand(strSql, _conn)
                    Dim dr As SqlDataReader = Await cmd.ExecuteReaderAsync
                    If dr.HasRows Then
                        Do While Await dr.ReadAsync
                            ' The aggregate query yields a single row; when no tickets match, its
                            ' value is NULL and is passed to DoubleOrDefault with 0 as the
                            ' default.
                            mySum = DbHelpers.DoubleOrDefault(dr("SumOfDeliveryCharges"), 0)
                        Loop
                    End If
                    ' The section is emitted only for a positive total, so a total of zero or
                    ' below gives an empty string.
                    If mySum > 0 Then
                        delChargesString += vbCr
                        delChargesString += MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.EndOfDay, "DELIVERY CHARGES")) + vbCr
                        delChargesString += MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.EndOfDay, "TOTAL"), FormatCurrency(mySum)) + vbCr
                    End If
                    cmd.Dispose()
                    dr.Close()
                    _conn.Close()
                    _conn.Dispose()
                End Using
                Return delChargesString
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function
        ''' <summary>
        ''' Same shape as DeliveryChargesReport, summing GratuityAmount under a "GRATUITIES"
        ''' heading.
        ''' </summary>
        Private Shared Async Function GratuitiesReport(ByVal includeScheduledOrders As Boolean) As Task(Of String)
            Try
                Dim strSql As String
                Dim gratuitiesString As String = String.Empty
                Dim mySum As Double = 0
                strSql = "SELECT Sum(GratuityAmount) As SumOfGratuityAmount FROM Tickets "
                strSql += " WHERE (Tickets.Void=0) AND (Tickets.Archived=0)"
                If (includeScheduledOrders = False) Then
                    strSql += " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
                End If
                Using _conn As New SqlConnection(ConnectionString.ConnString(False))
                    _conn.Open()
                    Dim cmd As New SqlCommand(strSql, _conn)
                    Dim dr As SqlDataReader = Await cmd.ExecuteReaderAsync
                    If dr.HasRows Then
                        Do While Await dr.ReadAsync
                            ' The single aggregate row; a NULL sum is handed to DoubleOrDefault
                            ' with a default of 0.
                            mySum = DbHelpers.DoubleOrDefault(dr("SumOfGratuityAmount"), 0)
                        Loop
                    End If
                    ' As with delivery charges, zero or negative totals leave the section out
                    ' entirely.
                    If mySum > 0 Then
                        gratuitiesString += vbCr
                        gratuitiesString += MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.EndOfDay, "GRATUITIES")) + vbCr
                        gratuitiesString += MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.EndOfDay, "TOTAL"), FormatCurrency(mySum)) + vbCr
                    End If
                    cmd.Dispose()
                    dr.Close()
                    _conn.Close()
                    _conn.Dispose()
                End Using
                Return gratuitiesString
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function

    End Class
End Namespace
