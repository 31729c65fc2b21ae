' Builds two end-of-day subreport sections as plain text, each a translated header followed by
' aligned label/value lines joined with carriage returns. The surcharge section sums surcharges
' over live tickets with a raw SQL query and appears only when that sum is positive. The
' order-number section reads ticket IDs through the entity context and prints a first and a last
' value. Both functions log any exception and return an empty string, so a failing section drops
' out of the report instead of stopping it.
Imports LormeTia
Imports PosExtensions.Common
Imports System.Drawing
Imports System.Data.SqlClient
Imports LormeTia.Enums
Imports System.Data.Entity
Imports SettingsHelpers

Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay
#Region "Totals"
    Private Shared Async Function SurchargesReport(includeScheduledOrders As Boolean) As Task(Of String)
        Try
            Dim Rpt As String = String.Empty
            Dim SumOfSurchargeAmount As Double = 0.0
            Dim Cmd As String = "SELECT Sum(SurchargeAmount) As SumOfSurchargeAmount FROM Tickets "
            Cmd &= " WHERE (Tickets.Void=0) AND (Tickets.Archived=0)"
            ' When scheduled orders are excluded, a delayed ticket counts only once settled:
            ' DelayOrder=1, Settled=0 is left out, while DelayOrder=1, Settled=1 is kept.
            If Not includeScheduledOrders Then Cmd &= " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
            Using CnRead As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                CnRead.Open()
                Dim PayCmd As New SqlCommand(Cmd, CnRead)
                Using PayReader As SqlDataReader = Await PayCmd.ExecuteReaderAsync
                    If PayReader.HasRows Then
                        ' An aggregate without GROUP BY returns one row, so the loop runs once; a
                        ' NULL sum from no matching tickets goes to DoubleOrDefault with a default
                        ' of 0.
                        While Await PayReader.ReadAsync
                            SumOfSurchargeAmount = DbHelpers.DoubleOrDefault(PayReader("SumOfSurchargeAmount"), 0)
                        End While
                        ' A total of zero or less leaves Rpt empty, so the caller gets no
                        ' surcharge section at all.
                        If (SumOfSurchargeAmount > 0) Then
                            Rpt &= vbCr & MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.RptHeaders, "SURCHARGES")) & vbCr
                            Rpt &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.RptHeaders, "TOTAL"), Microsoft.VisualBasic.Strings.FormatCurrency(SumOfSurchargeAmount)) & vbCr
                        End If
                    End If
                    PayCmd.Dispose()
                    PayReader.Close()
                    CnRead.Close()
                    CnRead.Dispose()
                End Using
            End Using
            Return Rpt
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function
#End Region

#Region "Order Number Range"

    Private Shared Async Function OrderNumberRange() As Task(Of String)
        Try
            Using db As New AppDBContext
                Dim Rpt As String = ""
                ' Reading .Value on Archived or Settled throws when one is null, and the Catch
                ' then returns an empty string; the query has no ordering, so first and last
                ' follow the order the rows come back in.
                Dim ListOfOrderNumbers As List(Of Integer) = Await (From x As Ticket In db.Tickets Where Not x.Archived.Value AndAlso x.Settled.Value Select x.TicketId).ToListAsync

                Rpt &= vbCr & MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.RptHeaders, "ORDER NUMBER RANGE")) & vbCr

                ' On an empty list FirstOrDefault and LastOrDefault give 0, so both lines print 0.
                Rpt &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.RptHeaders, "STARTING"), ListOfOrderNumbers.FirstOrDefault.ToString) & vbCr

                Rpt &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.RptHeaders, "ENDING"), ListOfOrderNumbers.LastOrDefault.ToString) & vbCr

                Return Rpt
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

#End Region

End Class
End Namespace
