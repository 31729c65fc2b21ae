' Totals the non-cash tips a server collected on open tickets and can also list them. Rows are
' gratuity-bearing transactions joined to their ticket and transaction type, skipping void or
' archived tickets and transactions and transaction type id 1. The total is always accumulated
' into nonCashGratuitiesTotal, while the ServerReportShowTipsCollected setting only controls
' whether the lines are printed. It then derives creditCardFees from a configured percentage, and
' ServerLiabilityReportInfo reads both fields later.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.Utilities

Partial Public Class ServerLiabilityReport

    Private Async Function strGratuityDetails(userId As Integer) As Task(Of String)

        Try
            Dim strSQL As String = String.Empty
            Dim DBConnection As SqlConnection
            Dim DBCommand As SqlCommand
            Dim reader As SqlDataReader
            Dim sngTotal As Double
            Dim strTemp As String = String.Empty
            Dim strLiabilityTextLog As String = String.Empty

            Dim intTxCount = 0
            'Check here to see if gratuities are to be displayed
            Dim gratDisplay = Await MiscUtilities.GetBool("ServerReportShowTipsCollected", False)

            sngTotal = 0

            strSQL = "SELECT Transactions.GratuityAmount, TransactionTypes.TransactionType, Transactions.TransactionTypeId, Transactions.TicketId "
            strSQL = strSQL & "FROM TransactionTypes INNER JOIN (Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId) ON "
            strSQL = strSQL & "TransactionTypes.TransactionTypeId = Transactions.TransactionTypeId "
            strSQL = strSQL & "WHERE (((Transactions.GratuityAmount)>0) AND ((Transactions.Void)=0) AND ((Tickets.Void)=0) AND "
            strSQL = strSQL & "((Transactions.Archived)=0) AND ((TransactionTypes.TransactionTypeId)<>1) AND ((Tickets.Archived)=0) AND "
            strSQL = strSQL & "((Tickets.UserId)= @UserId));"

            DBConnection = New SqlConnection(ConnectionString.ConnString(False))
            Using DBConnection
                DBConnection.Open()
                DBCommand = New SqlCommand(strSQL, DBConnection)
                DBCommand.Parameters.AddWithValue("@UserId", userId)

                reader = Await DBCommand.ExecuteReaderAsync
                Using reader

                    If reader.HasRows Then

                        ' The header is printed only when tips are shown, but the loop below still
                        ' reads every row to build the total.
                        If gratDisplay Then
                            strLiabilityTextLog = strLiabilityTextLog & MiniReportFormat.CenterLineRpt("*", 40) & VBNewLine
                            strTemp = strLiabilityTextLog
                            strLiabilityTextLog = strTemp & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.MultipleScreens, "NON-CASH TIPS"), 40) & VBNewLine
                        End If

                        Do While Await reader.ReadAsync
                            ' Counts one per qualifying transaction; the count is shown in
                            ' parentheses on the total line.
                            intTxCount = intTxCount + 1
                            If gratDisplay Then
                                strTemp = strLiabilityTextLog
                                ' The transaction type name is cut to 11 characters so the order
                                ' number and type fit on the 40-column line.
                                strLiabilityTextLog = strTemp & MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.MultipleScreens, "ORDER") & " " & reader("TicketId") & "/" & Left(reader("TransactionType"), 11), FormatNumber(reader("GratuityAmount"), 2)) & VBNewLine
                            End If
                            ' Added unrounded, unlike the paid-out and order sections, which round
                            ' each amount before summing.
                            sngTotal = sngTotal + reader("GratuityAmount")
                        Loop

                        If gratDisplay Then
                            strTemp = strLiabilityTextLog
                            strLiabilityTextLog = strTemp & MiniReportFormat.ExpandLineRpt("         ", "---------------") & VBNewLine
                            strTemp = strLiabilityTextLog
                            strLiabilityTextLog = strTemp & MiniReportFormat.ExpandLineRpt("         ", Await _translations.TranStr(eScreenID.MultipleScreens, "TOTAL") & " (" & intTxCount.ToString() & "):  " & FormatNumber(sngTotal, 2)) & VBNewLine & VBNewLine
                        End If

                    End If

                    DBCommand.Dispose()
                    reader.Close()
                    DBConnection.Close()
                    DBConnection.Dispose()
                End Using
            End Using

            'This is saved so that the merchant side api can later get the gratuity details.
            nonCashGratuitiesTotal = sngTotal

            Dim ccTipFees = Await MiscUtilities.GetNumeric("ServerBankingCreditCardTipsPercentage", 0)

            ' Reset before the check so a fee from a previous user in the same report run does not
            ' carry over when this user has no tips or the percentage is 0.
            creditCardFees = 0
            If ccTipFees > 0 AndAlso nonCashGratuitiesTotal > 0 Then

                ' The setting is a percentage: with 80.00 in tips and a setting of 3, the fee is
                ' 0.01 × 80 × 3 = 2.40, and the printed line reads "3% CC TIPS FEES:  2.40".
                creditCardFees = FormatNumber((0.01 * nonCashGratuitiesTotal * ccTipFees), 2)
                strTemp = strLiabilityTextLog
                strLiabilityTextLog = strTemp & MiniReportFormat.ExpandLineRpt("         ", ccTipFees & "% " & Await _translations.TranStr(eScreenID.MultipleScreens, "CC TIPS FEES") & ":  " & creditCardFees) & VBNewLine & VBNewLine
            End If

            Return strLiabilityTextLog

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "strGratuityDetails")
        End Try
        Return String.Empty
    End Function

End Class
