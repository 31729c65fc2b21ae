' Builds the plain-text refunds mini report. One SQL query selects every unarchived, voided ticket
' with a nonzero RefundId and computes each ticket's amount in SQL. The reader loop then appends a
' five-line block per ticket and keeps a running total. The SQL text is edited before it runs,
' based on the gratuity setting and the vatTax flag. Both the final SQL and the text are returned
' in a MiniReportInfo, and any exception is logged and yields Nothing.
Imports LormeTia
Imports LormeTia.Enums
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Strings

Partial Public Class MiniReportsManagerScreen

    Public Async Function RefundsReport() As Task(Of MiniReportInfo)
        Dim conn As SqlConnection = Nothing
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        Try
            Dim mySql As String
            Dim myReportText As String = String.Empty
            Dim total As Double = 0

            ' TicketAmount example: Subtotal 20, Discount 2, Tax1 1, GratuityAmount 3 and other
            ' terms 0 gives 22; with gratuities excluded it gives 19.
            mySql = "SELECT OrderTypeId, UserId, TicketId, ([Subtotal]-[Discount]+[Tax1]+[Tax2]+[Tax3]+[SurchargeAmount]+[DeliveryCharge]+[GratuityAmount]) As TicketAmount, "
            mySql &= "VoidReasonId, VoidUserId, RefundId From Tickets Where Archived = 0 And Void <> 0 And RefundId <> 0"

            Dim reportIncludeGratuities As Boolean = Await PosExtensions.Utilities.MiscUtilities.GetBool("ReportsIncludeGratuities", False)
            ' These Replace calls only match while the expression keeps the exact text
            ' "+[GratuityAmount]" and "+[Tax1]+[Tax2]+[Tax3]". Reordering or respacing those terms
            ' silently leaves them in the sum.
            If reportIncludeGratuities = False Then
                mySql = mySql.Replace("+[GratuityAmount]", String.Empty)
            End If

            If vatTax Then
                mySql = mySql.Replace("+[Tax1]+[Tax2]+[Tax3]", String.Empty)
            End If

            conn = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            conn.Open()
            cmd = New SqlCommand(mySql, conn)
            dr = Await cmd.ExecuteReaderAsync
            If dr.HasRows Then
                Do While Await dr.ReadAsync
                    ' Sums the same SQL-computed amount that is printed for each ticket, so the
                    ' report total matches the listed lines.
                    total += dr("TicketAmount")
                    Dim dupText = myReportText
                    myReportText = dupText & vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "ORDER") & "# " & dr("TicketId"), Await _miniReportHelpers.GetOrderTypeNameFromID(dr("OrderTypeId")))
                    dupText = Nothing
                    dupText = myReportText
                    myReportText = dupText & vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "SERVER") & ":", Await PosExtensions.Utilities.MiscUtilities.UserFirstLastInitial(dr("UserId")))
                    dupText = Nothing
                    dupText = myReportText
                    myReportText = dupText & vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "REFUND BY") & ":", Await PosExtensions.Utilities.MiscUtilities.UserFirstLastInitial(dr("VoidUserId")))
                    dupText = Nothing
                    dupText = myReportText
                    myReportText = dupText & vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "REASON") & ":", Await TempRoutinesNeedToUpdate.RefundReasonFromRefundId(dr("RefundId")))
                    dupText = Nothing
                    dupText = myReportText
                    myReportText = dupText & vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Orders, "TOTAL") & ":", FormatCurrency(dr("TicketAmount"))) & vbCrLf
                    dupText = Nothing
                Loop

                ' The footer is written only when the sum is positive, so rows whose amounts total
                ' zero or less print their blocks without a report total.
                If total > 0 Then
                    Dim dupText = myReportText
                    myReportText = dupText & vbCrLf & MiniReportFormat.DashedLineRpt() & vbCrLf
                    dupText = Nothing
                    dupText = myReportText
                    myReportText = dupText & MiniReportFormat.ExpandLineRpt("     " & Await _translations.TranStr(eScreenID.Orders, "REPORT TOTAL"), FormatCurrency(total)) & vbCrLf
                    dupText = Nothing
                    dupText = myReportText
                    myReportText = dupText & MiniReportFormat.DashedLineRpt() & vbCrLf
                End If
            Else
                Dim dupText = myReportText
                ' With no matching rows, the report is a single message centered to a 40-character
                ' width.
                myReportText = dupText & vbCr & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.Orders, "NO REFUNDS FOUND"), 40)
                dupText = Nothing
            End If

            dr.Close()
            cmd.Dispose()
            conn.Close()
            conn.Dispose()
            ' Both the rows path and the empty path end with this trailing carriage return.
            myReportText = myReportText & vbCr

            Return New MiniReportInfo With {.Sql = mySql, .ReportText = myReportText}
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Each cleanup is guarded because the failure may happen before the reader, command or
            ' connection exists. Callers get Nothing rather than a partial report.
            If dr IsNot Nothing Then dr.Close()
            If cmd IsNot Nothing Then cmd.Dispose()
            If conn IsNot Nothing Then conn.Dispose()
            Return Nothing
        End Try
    End Function

End Class
