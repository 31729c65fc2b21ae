' Reads one server's mandatory gratuities from ticket rows, prints an optional numbered listing
' with a header and a counted total, and stores the raw sum in the shared mandatoryGratuitiesTotal
' field. ServerLiabilityReportInfo calls this once per server block, after the deposits section,
' and later subtracts and prints that field only when ServerBankingDeductMandatoryGratuities is
' on. Because the field is overwritten on every call, it must run before the liability is computed
' for the same server.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.Utilities

Partial Public Class ServerLiabilityReport

    ''' <summary>
    ''' Lists mandatory gratuities on this server's live tickets and stores their sum in
    ''' mandatoryGratuitiesTotal for the summary. Lines are written only when
    ''' ServerReportShowMandatoryGratuities is on; the total is always computed.
    ''' </summary>
    Private Async Function strServerMandatoryGratuities(lUserId As Integer) As Task(Of String)
        ' Any SQL or conversion failure drops to the Catch, so the caller gets an empty section
        ' instead of an exception.
        Try
            Dim strSQL As String = String.Empty
            Dim strAmount As String = String.Empty
            Dim DBConnection As SqlConnection
            Dim DBCommand As SqlCommand
            Dim reader As SqlDataReader
            Dim sngTotal As Double
            Dim intTotalItems As Integer = 0
            Dim strTemp As String = String.Empty
            Dim strLiabilityTextLog As String = String.Empty
            Dim strHeader As String
            Dim strAdd As String
            sngTotal = 0
            ' Defaults to False, so a missing setting hides the listing but leaves the sum intact.
            Dim mandatoryDisplay = Await MiscUtilities.GetBool("ServerReportShowMandatoryGratuities", False)

            ' Reads the ticket-level Tickets.GratuityAmount, not the per-payment
            ' Transactions.GratuityAmount used for non-cash tips.
            strSQL = "SELECT TicketId, GratuityAmount From Tickets Where GratuityAmount > 0 And Void = 0 And Archived = 0  And UserId = @UserId"


            DBConnection = New SqlConnection(ConnectionString.ConnString(False))
            Using DBConnection
                DBConnection.Open()
                DBCommand = New SqlCommand(strSQL, DBConnection)
                DBCommand.Parameters.AddWithValue("@UserId", lUserId)
                reader = Await DBCommand.ExecuteReaderAsync
                Using reader
                    ' With no matching tickets, neither header nor total line is written and the
                    ' section is an empty string.
                    If reader.HasRows Then
                        If mandatoryDisplay Then
                            strLiabilityTextLog = strLiabilityTextLog & MiniReportFormat.CenterLineRpt("*", 40) & VBNewLine
                            strHeader = strLiabilityTextLog
                            strLiabilityTextLog = strHeader & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.MultipleScreens, "MANDATORY GRATUITIES"), 40) & VBNewLine
                        End If
                        Do While Await reader.ReadAsync
                            intTotalItems = intTotalItems + 1
                            If mandatoryDisplay Then
                                strAmount = strLiabilityTextLog
                                ' The running count numbers each line as (1), (2) and so on.
                                strAdd = intTotalItems
                                strLiabilityTextLog = strAmount & MiniReportFormat.ExpandLineRpt("   (" & strAdd & ") " & Await _translations.TranStr(eScreenID.MultipleScreens, "ORDER") & " " & reader("TicketId"), FormatNumber(reader("GratuityAmount"), 2)) & VBNewLine
                            End If
                            ' Raw amounts are summed here. The printed total rounds only the final
                            ' sum, not each line.
                            sngTotal = sngTotal + reader("GratuityAmount")
                        Loop
                        If mandatoryDisplay Then
                            strTemp = strLiabilityTextLog
                            ' Example: tickets with 10.25 and 4.50 print a TOTAL (2) line of
                            ' 14.75.
                            strLiabilityTextLog = strTemp & MiniReportFormat.ExpandLineRpt("         ", Await _translations.TranStr(eScreenID.MultipleScreens, "TOTAL") & " (" & intTotalItems.ToString & "):  " & FormatNumber(sngTotal, 2)) & VBNewLine & VBNewLine
                        End If
                    End If
                    ' Dispose may be called more than once, so the End Using blocks that follow
                    ' release these objects again without error.
                    DBCommand.Dispose()
                    reader.Close()
                    DBConnection.Close()
                    DBConnection.Dispose()
                End Using
            End Using
            ' Zero when no rows match.
            mandatoryGratuitiesTotal = sngTotal
            Return strLiabilityTextLog
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "strServerMandatoryGratuities")
            ' On error the section is empty and mandatoryGratuitiesTotal is not assigned.
            Return String.Empty
        End Try
    End Function


End Class
