' Builds the text of a voided-tickets mini report from the Tickets table. VoidsReport shapes one
' SQL query from settings, reads each matching ticket, and appends a formatted block per ticket
' plus a grand total to one string. Labels come from _translations, names and reasons from helper
' lookups, and line layout from MiniReportFormat. The result pairs the report text with the SQL
' that was run.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports PosExtensions.Utilities
Imports SettingsHelpers

Partial Public Class MiniReportsManagerScreen


#Region "Front End  Reports"

#Region "Back End Support Routines"

    ''' <summary>
    ''' Any exception is logged and the function returns Nothing, so callers must handle a missing
    ''' result.
    ''' </summary>
    Public Async Function VoidsReport() As Task(Of MiniReportInfo)
        Try
            Dim sql As String
            Dim txtLine As String = String.Empty
            Dim voidTotal As Double = 0
            Dim dr As SqlDataReader
            ' The Replace calls below remove terms by exact text, so the term spelling here must
            ' match theirs. Only unarchived, non-refund, voided tickets are read.
            sql = "SELECT OrderTypeId, UserId, TicketId, ([Subtotal]-[Discount]+[Tax1]+[Tax2]+[Tax3]+[SurchargeAmount]+[DeliveryCharge]+[GratuityAmount]) As TicketAmount, "
            sql &= "VoidReasonId, VoidUserId From Tickets Where Archived = 0 And RefundId = 0 And Void <> 0"
            Dim withGratuities As Boolean = Await MiscUtilities.GetBool("ReportsIncludeGratuities", False)
            If withGratuities = False Then
                sql = sql.Replace("+[GratuityAmount]", String.Empty)
            End If
            ' When vatTax is true, all three tax terms are dropped. For example, subtotal 10,
            ' discount 1 and taxes 0.90 give 9.90 without vatTax and 9.00 with it, if the other
            ' charges are zero.
            If vatTax Then
                sql = sql.Replace("+[Tax1]+[Tax2]+[Tax3]", String.Empty)
            End If
            Using cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                cn.Open()
                Dim cmd As New SqlCommand(sql, cn)
                dr = Await cmd.ExecuteReaderAsync
                If dr.HasRows Then
                    Do While Await dr.ReadAsync
                        ' Each row adds to the running total, then writes five lines: order number
                        ' with type, server, voiding user, reason and amount.
                        voidTotal += dr("TicketAmount")

                        Dim order As String = " " & Await _translations.TranStr(eScreenID.All, "ORDER") & "# "
                        Dim temp As String = order & dr("TicketId")
                        Dim orderTypeName As String = Await _miniReportHelpers.GetOrderTypeNameFromID(dr("OrderTypeId"))
                        Dim reportTitle As String = " " & Await _translations.TranStr(eScreenID.All, "SERVER") & ":"
                        txtLine &= vbCr & MiniReportFormat.ExpandLineRpt(temp, orderTypeName)
                        Dim tempUser As String = Await MiscUtilities.UserFirstLastInitial(dr("UserId"))
                        txtLine &= vbCr & MiniReportFormat.ExpandLineRpt(reportTitle, tempUser)
                        reportTitle = " " & Await _translations.TranStr(eScreenID.All, "VOID BY") & ":"
                        Dim tempVoidUser As String = Await MiscUtilities.UserFirstLastInitial(dr("VoidUserId"))
                        txtLine &= vbCr & MiniReportFormat.ExpandLineRpt(reportTitle, tempVoidUser)

                        reportTitle = " " & Await _translations.TranStr(eScreenID.All, "REASON") & ":"
                        Dim tempReason As String = Await TempRoutinesNeedToUpdate.VoidReasonFromId(dr("VoidReasonId"))
                        txtLine &= vbCr & MiniReportFormat.ExpandLineRpt(reportTitle, tempReason)

                        reportTitle = " " & Await _translations.TranStr(eScreenID.All, "TOTAL") & ":"
                        txtLine &= vbCr & MiniReportFormat.ExpandLineRpt(reportTitle, Microsoft.VisualBasic.Strings.FormatCurrency(dr("TicketAmount"))) & vbCrLf

                    Loop
                    ' The summary block appears only for a positive sum. Voids of 12.50 and 7.50
                    ' print a report total of 20.00, and a zero sum prints no block.
                    If voidTotal > 0 Then
                        txtLine &= vbCrLf & MiniReportFormat.DashedLineRpt() & vbCrLf
                        Dim reportTitle As String = Await _translations.TranStr(eScreenID.All, "REPORT TOTAL")
                        txtLine &= MiniReportFormat.ExpandLineRpt("     " & reportTitle, Microsoft.VisualBasic.Strings.FormatCurrency((voidTotal))) & vbCrLf
                        txtLine &= MiniReportFormat.DashedLineRpt() & vbCrLf
                    End If
                Else
                    Dim reportTitle As String = Await _translations.TranStr(eScreenID.All, "NO VOIDS FOUND")
                    ' With no rows, the report is a single line centred in 40 columns.
                    txtLine &= vbCr & MiniReportFormat.CenterLineRpt(reportTitle, 40)
                End If

                dr.Close()
                cmd.Dispose()
                cn.Close()
                cn.Dispose()
            End Using
            txtLine &= vbCr
            ' Sql holds the query after the Replace edits, matching what was executed.
            Dim tmp As New MiniReportInfo With {.Sql = sql, .ReportText = txtLine}
            Return tmp
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return Nothing
    End Function

#End Region

#End Region


End Class
