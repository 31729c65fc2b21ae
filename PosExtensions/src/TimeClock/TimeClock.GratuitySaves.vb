' Builds a text report of one user's non-cash tips and writes shift data to the TimeSheet table.
' The report queries ticket transactions directly, adds one line per row plus a running total, and
' always ends with an end-of-report footer. SaveCashDrawer and SaveGratuityTimeClock pass their
' SQL to mAdo.SqlExecuteAsync, while the insert opens its own connection so it can read back the
' new TimeSheetID. Every method logs any exception and returns a fallback value (an empty string,
' False or 0) instead of throwing, so callers must check the result.
Imports System.Data.SqlClient
Imports System.Text.Json
Imports System.Xml.Serialization
Imports LormeTia
Imports GoogleApi.Entities.Interfaces
Imports Microsoft.VisualBasic
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports SettingsHelpers

Namespace TimeClock
    Partial Public Class TimeClock


#Region "Reports"
        ''' <summary>
        ''' Returns the whole report text, or an empty string if any step fails, including the
        ''' lookup of the user's name for the header.
        ''' </summary>
        Public Shared Async Function NonCashGratuitiesReport(userId As Integer, miniReportHeaderText As MiniReportHeaderText) As Task(Of String)
            Try
                Dim nonCashGratuitiesReportString As String
                Dim item As Integer
                Dim totalGratsDec As Double = 0
                Dim mHeaderText = miniReportHeaderText

                nonCashGratuitiesReportString = MiniReportFormat.MiniReportHeader(mHeaderText, "NON-CASH GRATUITIES REPORT", Await MiscUtilities.UserFullNameFirstLast(userId))
                mHeaderText = Nothing

                Dim sqlString As String
                sqlString = "SELECT Sum(Transactions.GratuityAmount) AS SumOfGratuityAmount, Sum(Transactions.Amount) AS SumOfTxAmount, TransactionTypes.TransactionType, Transactions.TicketId "
                sqlString = sqlString & "FROM TransactionTypes INNER JOIN ((Users INNER JOIN Tickets ON Users.UserId = Tickets.UserId) INNER JOIN Transactions ON "
                sqlString = sqlString & "(Tickets.TicketId = Transactions.TicketId) AND (Users.UserId = Transactions.UserId)) ON TransactionTypes.TransactionTypeId = Transactions.TransactionTypeId "
                ' Keeps only rows with a positive gratuity on tickets that are neither archived
                ' nor void, from transactions that are not void, whose type id is not 1, and that
                ' belong to the ticket's own user through the join.
                sqlString &= "Where (((Transactions.GratuityAmount) > 0) And ((Tickets.Archived) = 0) And ((TransactionTypes.TransactionTypeId) <> 1) And ((Tickets.UserId) = " & userId & ") And ((Tickets.Void) = 0) And ((Transactions.Void) = 0)) "
                ' TransactionId is in the grouping, so each transaction is its own row and the
                ' sums cover one transaction. A ticket paid by two cards with tips is listed
                ' twice.
                sqlString = sqlString & "GROUP BY TransactionTypes.TransactionType, Transactions.TicketId, Transactions.TransactionId;"

                Dim sdr As SqlDataReader
                Dim cmd As SqlCommand
                Using myConnection = New SqlConnection(ConnectionString.ConnString)
                    myConnection.Open()
                    cmd = New SqlCommand(sqlString, myConnection)
                    sdr = Await cmd.ExecuteReaderAsync
                    ' With rows, the column heading is written. Without rows, only a centered
                    ' message is written, before the shared footer.
                    If sdr.HasRows Then
                        nonCashGratuitiesReportString = nonCashGratuitiesReportString & vbCr & vbCr
                        nonCashGratuitiesReportString = nonCashGratuitiesReportString & MiniReportFormat.CenterLineRpt("  ORDER#   TRANS TYPE      TIP AMNT", 40) & vbCr & vbCr
                        While Await sdr.ReadAsync
                            item = item + 1
                            ' The counter only adds a blank line before every entry after the
                            ' first, so the entries are separated by blank lines.
                            If item > 1 Then nonCashGratuitiesReportString = nonCashGratuitiesReportString & vbCr
                            'Non-Cash Gratuities
                            totalGratsDec = totalGratsDec + CDbl(sdr.Item("SumOfGratuityAmount"))
                            ' Str puts a leading space before a positive number, so ticket 42
                            ' becomes " 42" before padding. FormatCurrency uses the current
                            ' culture.
                            nonCashGratuitiesReportString = nonCashGratuitiesReportString & MiniReportFormat.ExpandLineRpt("    " + TimeClock.PadTo5(Str(sdr.Item("TicketId"))) + "    " + Convert.ToString(sdr.Item("TransactionType")), FormatCurrency(Convert.ToDouble(sdr.Item("SumOfGratuityAmount")))) & vbCr
                        End While
                        ' The total adds Double values, so for tips of 2.5 and 3.25 it prints
                        ' "TOTAL: $5.75" under a US culture.
                        nonCashGratuitiesReportString = nonCashGratuitiesReportString & MiniReportFormat.ExpandLineRpt(" ", "TOTAL: " + FormatCurrency(totalGratsDec)) & vbCr
                    Else
                        nonCashGratuitiesReportString = nonCashGratuitiesReportString & vbCr & MiniReportFormat.CenterLineRpt("NO CURRENT NON-CASH GRATUITIES", 40) & vbCr & vbCr
                    End If

                    'Close SqlConnection
                    cmd.Dispose()
                    sdr.Close()
                    myConnection.Close()
                    myConnection.Dispose()
                End Using

                ' The footer is appended both when rows were found and when none were.
                nonCashGratuitiesReportString = nonCashGratuitiesReportString + vbCr + MiniReportFormat.CenterLineRpt("--END OF REPORT--", 40) & vbCr

                Return nonCashGratuitiesReportString
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return String.Empty
            End Try
        End Function
#End Region

#Region "SQL"
        ''' <summary>
        ''' True means only that no exception occurred. It does not confirm that any row matched
        ''' timeSheetId.
        ''' </summary>
        Public Shared Async Function SaveCashDrawer(cashDrawerId As Integer, timeSheetId As Integer) As Task(Of Boolean)
            Try
                Dim sqlString = "Update TimeSheet Set CashDrawerId = " & cashDrawerId & " Where TimeSheetId = " & timeSheetId
                Await mAdo.SqlExecuteAsync(sqlString)

                Return True
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function

        Public Shared Async Function SaveGratuityTimeClock(declaredCashTips As Double, nonCashTips As Double, tipableSales As Double, timeSheetId As Integer) As Task(Of Boolean)
            Try
                ' Str always writes a period as the decimal separator, whatever the culture, so
                ' 12.5 becomes " 12.5", which SQL reads as a number.
                Dim sqlString = "Update Timesheet set GratuitiesCash = " & Str(declaredCashTips) & ", GratuitiesNonCash = " & Str(nonCashTips) & ", TipableSales = " & Str(tipableSales) & " Where TimeSheetID = " & timeSheetId
                Await mAdo.SqlExecuteAsync(sqlString)

                Return True
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Returns the new TimeSheetID, or 0 if the insert or the read fails.
        ''' </summary>
        Public Shared Async Function SaveTimeSheetRecordAndReturnId(timeSheetRecord As TimeSheet) As Task(Of Integer)
            Try
                Dim sqlString = "Insert Into TimeSheet (UserId, PermissionId, ShiftStart, ShiftEnd, CashDrawerId, GratuitiesCash, IsClockedOut) Values ("
                With timeSheetRecord
                    sqlString &= .UserId.ToString & ", " & .PermissionId.ToString & ", '"
                    ' Both shift times go in as quoted text in the form that
                    ' DateTimeHelpers.StandardDate produces.
                    sqlString &= DateTimeHelpers.StandardDate(.ShiftStart) & "', '"
                    sqlString &= DateTimeHelpers.StandardDate(.ShiftEnd) & "', "
                    ' GratuitiesCash is written as 0 when it has no value.
                    sqlString &= .CashDrawerId.Value.ToString & ", " & Str(If(.GratuitiesCash.HasValue AndAlso IsNumeric(.GratuitiesCash), .GratuitiesCash, 0)) & ", "
                    ' CInt(True) is -1 in Visual Basic. Math.Abs turns it into 1, and False stays
                    ' 0.
                    sqlString &= Math.Abs(CInt(.IsClockedOut.Value)).ToString & ")"
                End With

                ' Stays 0 when the batch returns no row.
                Dim timeSheetId = 0

                ' Runs the insert and reads back the identity generated by it in the same
                ' batch.
                sqlString &= "; Select CAST(SCOPE_IDENTITY() AS int) AS TimeSheetID"
                Dim sqlDr As SqlDataReader
                Dim sqlCmd As SqlCommand
                Using myConnection = New SqlConnection(ConnectionString.ConnString)
                    myConnection.Open()
                    sqlCmd = New SqlCommand(sqlString, myConnection)
                    sqlDr = Await sqlCmd.ExecuteReaderAsync

                    While Await sqlDr.ReadAsync
                        ' The batch returns one row, so this loop runs at most once. The id stays 0 if
                        ' the value is null.
                        timeSheetId = DbHelpers.IntOrDefault(sqlDr.Item("TimeSheetID"), 0)
                    End While

                    'Close Connections
                    sqlCmd.Dispose()
                    sqlDr.Close()
                    myConnection.Close()
                    myConnection.Dispose()
                End Using

                Return timeSheetId
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return 0
            End Try
        End Function
#End Region

    End Class
End Namespace
