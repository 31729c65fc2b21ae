' Builds the text of a voided-ticket report, either for a date range or, in the manager variant,
' for every unarchived ticket. A SQL query is assembled whose ticket-amount expression is trimmed
' by the gratuity, delivery, surcharge and VAT flags, then run through SqlClient. Each voided
' ticket adds a block of label lines, with translated labels and looked-up names awaited row by
' row. A total block follows, and the final query text is returned with the report text.
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports PosExtensions._miniReportHelpers
Imports PosExtensions._translations
Imports PosExtensions.MiniReportFormat
Imports PosExtensions.Utilities

Partial Public Class MiniReports

    ''' <summary>
    ''' Voids Report
    ''' </summary>
    ''' <param name="managerReport">True if manager should see report info</param>
    ''' <param name="strStartDateUS">Report start date and time</param>
    ''' <param name="strEndDateUS">Report end date and time</param>
    ''' <param name="strStartDateLocal">Report local start date and time</param>
    ''' <param name="strEndDateLocal">Report local end date and time</param>
    Public Shared Async Function VoidsReport(managerReport As Boolean, strStartDateUS As String, strEndDateUS As String, strStartDateLocal As String, strEndDateLocal As String, vatTax As Boolean, miniReportHeaderText As MiniReportHeaderText, includeGratuities As Boolean,
                                             includeDeliveryCharges As Boolean, includeSurcharges As Boolean) As Task(Of MiniReportInfo)
        Try
            Dim strSql As String = String.Empty
            Dim strForTicket = vbCr
            Dim dblTotal As Double = 0.0

            If managerReport = False Then
                strForTicket &= Await PrintDateRange(strStartDateLocal, strEndDateLocal)

                ' TicketAmount is the subtotal less discount plus the three taxes, surcharge,
                ' delivery charge and gratuity. Only tickets with RefundId 0 and a nonzero Void
                ' flag are selected.
                strSql = "SELECT OrderTypeId,UserId,TicketId, ([Subtotal]-[Discount]+[Tax1]+[Tax2]+[Tax3]+[SurchargeAmount]+[DeliveryCharge]+[GratuityAmount]) As TicketAmount, "
                strSql &= "VoidReasonId, VoidUserId From Tickets Where RefundId = 0 And Void <> 0 And "
                ' The date strings are concatenated straight into the SQL text, so they must
                ' already be valid SQL literals. Both ends of the range are inclusive.
                strSql &= " (TimeDateStamp >= " & strStartDateUS & " And TimeDateStamp <= " & strEndDateUS & ")"
            Else
                'manager report
                strSql = "SELECT OrderTypeId, UserId, TicketId, ([Subtotal]-[Discount]+[Tax1]+[Tax2]+[Tax3]+[SurchargeAmount]+[DeliveryCharge]+[GratuityAmount]) As TicketAmount, "
                ' The manager variant has no date filter, and the four date arguments go unused.
                strSql &= "VoidReasonId, VoidUserId From Tickets Where Archived = 0 And RefundId = 0 And Void <> 0"
            End If

            ' Each removal matches the exact text of the amount expression. For example, with
            ' gratuities excluded and vatTax set, the expression ends up as
            ' [Subtotal]-[Discount]+[SurchargeAmount]+[DeliveryCharge].
            If includeGratuities = False Then
                strSql = strSql.Replace("+[GratuityAmount]", String.Empty)
            End If

            If includeDeliveryCharges = False Then
                strSql = strSql.Replace("+[DeliveryCharge]", String.Empty)
            End If

            If includeSurcharges = False Then
                strSql = strSql.Replace("+[SurchargeAmount]", String.Empty)
            End If

            ' With VAT, all three tax columns are dropped from the amount together.
            If vatTax = True Then
                strSql = strSql.Replace("+[Tax1]+[Tax2]+[Tax3]", String.Empty)
            End If

            Using conn As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                conn.Open()
                Dim cmd As New SqlClient.SqlCommand(strSql, conn)

                Using reader As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync

                    If reader.HasRows Then

                        Do While Await reader.ReadAsync
                            dblTotal += Convert.ToDouble(reader("TicketAmount"))

                            ' Each row awaits several translation and name lookups, so the cost
                            ' grows with the number of voided tickets.
                            strForTicket &= vbCr & ExpandLineRpt(" " & Await TranStr(eScreenID.Tickets, "ORDER") & "# " & Convert.ToInt32(reader("TicketId")), Await GetOrderTypeNameFromID(Convert.ToInt32(reader("OrderTypeId"))))
                            strForTicket &= vbCr & ExpandLineRpt(" " & Await TranStr(eScreenID.Tickets, "SERVER") & ":", Await MiscUtilities.UserFirstLastInitial(Convert.ToInt32(reader("UserId"))))
                            strForTicket &= vbCr & ExpandLineRpt(" " & Await TranStr(eScreenID.Tickets, "VOID BY") & ":", Await MiscUtilities.UserFirstLastInitial(Convert.ToInt32(reader("VoidUserId"))))

                            strForTicket &= vbCr & ExpandLineRpt(" " & Await TranStr(eScreenID.Tickets, "REASON") & ":", Await TempRoutinesNeedToUpdate.VoidReasonFromId(Convert.ToInt32(reader("VoidReasonId"))))
                            ' A digit count of -1 makes FormatCurrency use the regional default
                            ' number of decimals.
                            strForTicket &= vbCr & ExpandLineRpt(" " & Await TranStr(eScreenID.Tickets, "TOTAL") & ":", FormatCurrency(Convert.ToDouble(reader("TicketAmount")), -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)) & vbCr

                        Loop

                        ' The total block appears only for a positive sum. Rows whose amounts sum
                        ' to zero or less still print, but get no total.
                        If dblTotal > 0.0 Then
                            strForTicket &= vbCr & DashedLineRpt() & vbCr
                            strForTicket &= ExpandLineRpt("     " & Await TranStr(eScreenID.Tickets, "REPORT TOTAL"), FormatCurrency(dblTotal, -1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)) & vbCr
                            strForTicket &= DashedLineRpt() & vbCr
                        End If
                    Else
                        ' When no voided ticket matches, this notice, centred to width 40,
                        ' replaces both the ticket lines and the total.
                        strForTicket = strForTicket & vbCr & CenterLineRpt(Await TranStr(eScreenID.Tickets, "NO VOIDS FOUND"), 40)
                    End If

                    reader.Close()
                    cmd.Dispose()
                    conn.Close()
                    conn.Dispose()
                End Using
            End Using

            strForTicket &= vbCr

            ' Sql returns the query as actually run, after the flag-driven removals.
            Return New MiniReportInfo With {.Sql = strSql, .ReportText = strForTicket}

        Catch ex As Exception
            ' Any failure is logged and yields Nothing rather than partial text, so callers must
            ' check for it.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

End Class
