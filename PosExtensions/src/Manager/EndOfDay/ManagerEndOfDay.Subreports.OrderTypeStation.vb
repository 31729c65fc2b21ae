' Builds two plain-text end-of-day subreports, sales grouped by order type and sales grouped by
' POS station, from tickets that are neither void nor archived. Each function assembles its SQL as
' text and then removes parts of it by string replacement, according to the vatTax,
' includeScheduledOrders and includeGratuities flags. It reads each group's total and ticket count
' and appends a translated header, one line per group, a rule and a grand total. An empty string
' comes back when no group matches or when an error is logged, so a caller can append the result
' unchanged.
Imports LormeTia
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports LormeTia.Enums
Imports Microsoft.VisualBasic

Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay

#Region "Sales By Order Type"
    Private Shared Async Function SalesByOrderTypeReport(ByVal vatTax As Boolean, ByVal includeScheduledOrders As Boolean,
                                                         ByVal includeGratuities As Boolean) As Task(Of String)
        Try
            Dim reportText As String = String.Empty
            ' TotalSales per ticket is Subtotal plus the three taxes minus Discount plus
            ' surcharge, delivery and gratuity. With Subtotal 10, Tax1 0.8, Discount 1,
            ' DeliveryCharge 2 and GratuityAmount 1.5 it is 13.3, 11.8 without gratuities, and
            ' 11.0 when vatTax also drops the taxes.
            Dim dSql As String =
            "SELECT OrderTypes.OrderType, Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]-[Discount]+Tickets.SurchargeAmount+[DeliveryCharge]+Tickets.GratuityAmount) AS TotalSales, "
            dSql &= "Count(Tickets.TicketId) AS CountOfTicketId "
            ' The INNER JOIN drops any ticket whose OrderTypeId has no row in OrderTypes, so these
            ' totals can come to less than the station totals.
            dSql &= "FROM OrderTypes INNER JOIN Tickets ON OrderTypes.OrderTypeId = Tickets.OrderTypeId WHERE (Tickets.Void=0) AND (Tickets.Archived=0) "

            If includeScheduledOrders = False Then
                ' Excluding scheduled orders still keeps a delayed ticket once it is settled; only
                ' delayed tickets not yet settled are dropped.
                dSql &= " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
            End If
            dSql &= "GROUP BY OrderTypes.OrderType "
            Dim grandTotal As Double = 0
            ' These removals work on the SQL text, so each search string must match the term
            ' exactly as the query spells it: Tickets.GratuityAmount here, but [GratuityAmount] in
            ' the station query.
            If includeGratuities = False Then dSql = dSql.Replace("+Tickets.GratuityAmount", String.Empty)
            If vatTax = True Then dSql = dSql.Replace("+[Tax1]+[Tax2]+[Tax3]", String.Empty)
            Using tcon As SqlConnection = New SqlConnection(ConnString(False))
                tcon.Open()
                Dim tcmd As SqlCommand = New SqlCommand(dSql, tcon)
                Dim dr As SqlDataReader = Await tcmd.ExecuteReaderAsync
                With dr
                    If .HasRows = True Then
                        reportText &= vbCr & SubreportHeader(Await _translations.TranStr(eScreenID.EndOfDayScreen, "SALES BY ORDER TYPE SUMMARY")) & vbCr
                        While Await dr.ReadAsync
                            ' The grand total is the running sum of the group totals as they are
                            ' read, kept as a Double, so it covers exactly the lines printed above
                            ' it.
                            grandTotal += Convert.ToDouble(.Item("TotalSales"))
                            reportText &= ExpandLineRpt("   " & Convert.ToString(.Item("OrderType")) & "(" &
                                    Convert.ToString(.Item("CountOfTicketId")) & ")", FormatCurrency(Convert.ToDouble(.Item("TotalSales")))) & vbCr
                        End While
                        reportText &= ExpandLineRpt(String.Empty, "==========") & vbCr
                        reportText &= ExpandLineRpt(String.Empty, FormatCurrency(grandTotal)) & vbCr
                    End If
                End With
                With tcmd
                    .Dispose()
                End With
                With dr
                    .Close()
                End With
                With tcon
                    .Close()
                    .Dispose()
                End With
            End Using
            Return reportText
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
#End Region

#Region "Sales By POS Station"
    Private Shared Async Function SalesByPosStationReport(ByVal vatTax As Boolean, ByVal includeScheduledOrders As Boolean,
                                                          ByVal includeGratuities As Boolean) As Task(Of String)
        Try
            Dim reportText As String = String.Empty
            Dim grandTotal As Double = 0
            Dim dSql As String =
            "SELECT Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]-[Discount]+[SurchargeAmount]+[DeliveryCharge]+[GratuityAmount]) AS TotalSales, " &
            "Count(Tickets.TicketId) AS CountOfTicketId, Tickets.TerminalId "
            dSql &= "FROM Tickets WHERE (Tickets.Void=0) AND (Tickets.Archived=0) "
            If includeScheduledOrders = False Then
                ' This is the same scheduled-order rule as in the order-type report, so a ticket
                ' is filtered the same way in both subreports.
                dSql &= " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
            End If
            dSql &= "GROUP BY Tickets.TerminalId "
            If includeGratuities = False Then dSql = dSql.Replace("+[GratuityAmount]", String.Empty)
            If vatTax = True Then dSql = dSql.Replace("+[Tax1]+[Tax2]+[Tax3]", String.Empty)
            Using tcon As SqlConnection = New SqlConnection(ConnString(False))
                tcon.Open()
                Dim tcmd As SqlCommand = New SqlCommand(dSql, tcon)
                Dim dr As SqlDataReader = Await tcmd.ExecuteReaderAsync
                With dr
                    If .HasRows = True Then
                        reportText &= vbCr & SubreportHeader(Await _translations.TranStr(eScreenID.EndOfDayScreen, "SALES BY STATION SUMMARY")) & vbCr
                        While Await dr.ReadAsync
                            grandTotal += Convert.ToDouble(.Item("TotalSales"))
                            ' Each line has the translated "POS STATION" label, the terminal id
                            ' and the ticket count, for example "   POS STATION 3 (42)", with the
                            ' group's currency total as the right-hand part.
                            reportText &= ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.EndOfDayScreen, "POS STATION" _
                                                        ) & " " & Convert.ToString(.Item("TerminalId")) & " (" &
                                    Convert.ToString(.Item("CountOfTicketId")) & ")", FormatCurrency(Convert.ToDouble(.Item("TotalSales")))) & vbCr
                        End While
                        reportText &= ExpandLineRpt(String.Empty, "==========") & vbCr
                        reportText &= ExpandLineRpt(String.Empty, FormatCurrency(grandTotal)) & vbCr
                    End If
                End With
                With tcmd
                    .Dispose()
                End With
                With dr
                    .Close()
                End With
                With tcon
                    .Close()
                    .Dispose()
                End With
            End Using
            Return reportText
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
#End Region

End Class
End Namespace
