' Lists one server's cash deposits with terminal and date, prints a counted total, and stores the
' sum in depositsTotal. ServerLiabilityReportInfo subtracts that field from the orders total and
' prints it in the summary only when it is above zero. No display setting is read here, so the
' listing appears whenever rows exist.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Partial Public Class ServerLiabilityReport

    ''' <summary>
    ''' Lists this server's cash deposits and stores their sum in depositsTotal, which the summary
    ''' subtracts from what the server owes.
    ''' </summary>
    Private Async Function strTotalServerDeposits(ServerId As Integer) As Task(Of String)
        ' These are declared before the Try and start as Nothing, so the Catch can release
        ' whatever was opened before a failure.
        Dim DBConnection As SqlConnection = Nothing
        Dim DBCommand As SqlCommand = Nothing
        Dim reader As SqlDataReader = Nothing
        Try
            Dim strSQL As String = String.Empty
            Dim strTemp As String = String.Empty
            Dim strLiabilityTextLog As String = String.Empty
            Dim strHeader As String
            Dim sngTotalDeposits As Double
            Dim intDepositCount As Integer

            strTemp = String.Empty
            intDepositCount = 0
            sngTotalDeposits = 0
            ' Only deposits that are not void, not archived and not flagged EndShift are counted.
            strSQL = "Select * From ServerDeposits Where (Void = 0) And (EndShift = 0) And (Archived = 0) And (UserId = @UserId)"

            DBConnection = New SqlConnection(ConnectionString.ConnString(False))
            DBConnection.Open()
            DBCommand = New SqlCommand(strSQL, DBConnection)
            DBCommand.Parameters.AddWithValue("@UserId", ServerId)
            reader = Await DBCommand.ExecuteReaderAsync
            If reader.HasRows Then
                strLiabilityTextLog = strLiabilityTextLog & MiniReportFormat.CenterLineRpt("*", 40) & VBNewLine
                strHeader = strLiabilityTextLog
                strLiabilityTextLog = strHeader & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.MultipleScreens, "SERVER DEPOSITS"), 40) & VBNewLine
                Do While Await reader.ReadAsync
                    ' The running count numbers each line as (1), (2) and so on, and is shown
                    ' again in the total line.
                    intDepositCount += 1
                    ' The raw amount is summed, while the printed line shows it rounded to two
                    ' places.
                    sngTotalDeposits += reader("Amount")
                    strTemp = strLiabilityTextLog
                    ' The line shows only the deposit date, not the time.
                    strLiabilityTextLog = strTemp & MiniReportFormat.ExpandLineRpt("   (" & intDepositCount & ") " & Await _translations.TranStr(eScreenID.MultipleScreens, "CASH DEP") & " " & Await _translations.TranStr(eScreenID.MultipleScreens, "T") & " " & reader("TerminalId") & " " & CDate(reader("TimeDateStamp")).ToShortDateString(), FormatNumber(reader("Amount"), 2)) & VBNewLine
                Loop
                strTemp = strLiabilityTextLog
                strLiabilityTextLog = strTemp & MiniReportFormat.ExpandLineRpt("         ", "---------------") & VBNewLine
                strTemp = strLiabilityTextLog
                ' Example: deposits of 20.00 and 15.50 print DEPOSITS TOTAL (2) as 35.50.
                strLiabilityTextLog = strTemp & MiniReportFormat.ExpandLineRpt("         ", Await _translations.TranStr(eScreenID.MultipleScreens, "DEPOSITS") & " " & Await _translations.TranStr(eScreenID.MultipleScreens, "TOTAL") & " (" & intDepositCount.ToString & "):  " & FormatNumber(sngTotalDeposits, 2)) & VBNewLine & VBNewLine
            End If
            DBCommand.Dispose()
            reader.Close()
            DBConnection.Close()
            DBConnection.Dispose()
            ' Zero when no deposits match.
            depositsTotal = sngTotalDeposits
            Return strLiabilityTextLog
        Catch ex As Exception
            ' On error, depositsTotal is not assigned and keeps whatever value it held before this
            ' call.
            ErrorLog.WriteErrorLog(ex, "strTotalServerDeposits")
            ' The null-conditional calls skip any object that was never created.
            reader?.Close()
            DBCommand?.Dispose()
            DBConnection?.Dispose()
            Return String.Empty
        End Try
    End Function

End Class
