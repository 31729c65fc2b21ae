' Builds the reimbursed section of a server's liability report. It reads the user's non-void,
' unarchived paid-out records whose reason matches the configured gratuity payout reason, and
' prints one line per record with its station and time, followed by a total. The running total is
' stored in the shared cashAlreadyPaidOut field, which ServerLiabilityReportInfo reads after
' calling this method and adds back into the liability.
Imports System.Data.SqlClient
Imports LormeTia.Enums
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.Utilities

Partial Public Class ServerLiabilityReport
    Private Async Function strServerCashAlreadyPaidOut(UserId As Integer) As Task(Of String)
        Try
            Dim strSQL As String = String.Empty
            Dim dblAmount As Double = 0
            Dim DBConnection As SqlConnection
            Dim DBCommand As SqlCommand
            Dim reader As SqlDataReader
            Dim strTemp As String = String.Empty
            Dim strLiabilityTextLog As String = String.Empty

            ' The reason id comes from settings with a default of 0, and only paid-outs recorded
            ' under that reason are counted.
            Dim payoutReasonId = Await MiscUtilities.GetNumeric("ServerGratuityPayoutReasonId", 0)
            strSQL = "SELECT PaidOutAmount, TerminalId, TimeDateStamp From PaidOutTransactions Where UserId = @UserId And Void = 0 And Archived = 0 And PaidOutReasonId = @PaidOutReasonId"

            DBConnection = New SqlConnection(ConnectionString.ConnString(False))
            Using DBConnection
                DBConnection.Open()
                DBCommand = New SqlCommand(strSQL, DBConnection)
                Using DBCommand
                    DBCommand.Parameters.AddWithValue("@UserId", UserId)
                    DBCommand.Parameters.AddWithValue("@PaidOutReasonId", payoutReasonId)
                    reader = Await DBCommand.ExecuteReaderAsync
                    Using reader
                        ' With no matching rows the method returns an empty string and the amount
                        ' stays 0, so the section is left out of the report.
                        If reader.HasRows Then
                            strLiabilityTextLog = strLiabilityTextLog & MiniReportFormat.CenterLineRpt("*", 40) & VBNewLine
                            strTemp = strLiabilityTextLog
                            strLiabilityTextLog = strTemp & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.MultipleScreens, "REIMBURSED (CURRENT BUSINESS DAY)"), 40) & VBNewLine
                            Do While Await reader.ReadAsync
                                strTemp = strLiabilityTextLog
                                ' Each line shows the station and the time as hour:minute AM/PM on
                                ' the left, and the amount to two decimals on the right.
                                strLiabilityTextLog = strTemp & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MultipleScreens, "STATION") & " " & reader.Item("TerminalId") & " " & Format(reader.Item("TimeDateStamp"), "h:mm tt"), FormatNumber(reader.Item("PaidOutAmount"), 2)) & VBNewLine
                                ' Each amount is rounded to two decimals before it is summed, so
                                ' the total matches the printed lines.
                                dblAmount = dblAmount + FormatNumber(reader.Item("PaidOutAmount"), 2)
                            Loop
                            strLiabilityTextLog = strLiabilityTextLog & MiniReportFormat.ExpandLineRpt("         ", "---------------") & VBNewLine
                            strTemp = strLiabilityTextLog
                            strLiabilityTextLog = strTemp & MiniReportFormat.ExpandLineRpt("         ", Await _translations.TranStr(eScreenID.MultipleScreens, "TOTAL") & ":  " & FormatNumber(dblAmount, 2)) & VBNewLine & VBNewLine
                        End If

                        DBCommand.Dispose()
                        reader.Close()
                        DBConnection.Close()

                        DBConnection.Dispose()
                    End Using
                End Using
            End Using

            ' Set only after the query succeeds; if an exception is caught, the field keeps the
            ' value it held before this call.
            cashAlreadyPaidOut = dblAmount

            Return strLiabilityTextLog
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "strServerCashAlreadyPaidOut")
            Return String.Empty
        End Try
    End Function

End Class
