' Builds a gratuity report grouped by user: a first query lists each UserId with tipped, non-void
' tickets, and for each one a second query sums tips per transaction and ticket. The outer reader
' stays open while each inner reader runs, so the inner queries use a second connection, and
' Finally disposes both readers and both connections. ccMethod chooses between
' CreditCardTransactions and Transactions, and ManagerReport chooses between a date range and
' unarchived rows. The method returns the report text and the last query built, or Nothing after
' logging an error.
Option Strict Off
Option Explicit On
Imports System.Text.RegularExpressions
Imports LormeTia
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports PosExtensions.Helpers
Imports Microsoft.VisualBasic
Partial Public Class MiniReports


    ''' <summary>
    ''' Callers must handle Nothing when an error escapes. A failure on a single detail row is
    ''' swallowed instead, so that row is simply missing from the text.
    ''' </summary>
    Shared Async Function CreditCardGratuitiesReport _
        (ManagerReport As Boolean, _
         strStartDateUS As String, _
         strEndDateUS As String, _
         strStartDateLocal As String, _
         strEndDateLocal As String, _
         VatTax As Boolean, _
         MiniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)

        ' These are declared outside Try so that Finally can dispose whatever was opened before a
        ' failure.
        Dim dataReader As SqlClient.SqlDataReader = Nothing
        Dim dataReader2 As SqlClient.SqlDataReader = Nothing
        Dim cnn As SqlClient.SqlConnection = Nothing
        Dim cnn2 As SqlClient.SqlConnection = Nothing

        Try

            Dim strTxt As String = vbCr

            '.................................................
            'do sql get UserId
            Dim strSQL As String

            ' Only non-manager reports print the date range header. Manager reports have no date
            ' filter and use Archived = 0 instead.
            If ManagerReport = False Then

                ' A nonzero ccMethod reads CreditCardTransactions with TransactionTypeId 1 or 4.
                ' Zero reads Transactions with 2, 3 or 18. The inner queries test ccMethod again,
                ' so both checks must agree for the user list to match the detail rows.
                If CreditCardHelpers.ccMethod() <> 0 Then
                    strTxt &= Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)

                    strSQL = "SELECT Tickets.UserId FROM Tickets INNER JOIN CreditCardTransactions ON Tickets.TicketId = CreditCardTransactions.TicketId WHERE "
                    strSQL &= "(TransactionTypeId = 1 Or TransactionTypeId=4) And "
                    ' The date strings are inserted verbatim, so each must already be a complete
                    ' SQL date literal. Both ends of the range are inclusive.
                    strSQL &= " (Tickets.TimeDateStamp >= " & strStartDateUS & " And Tickets.TimeDateStamp <= " & strEndDateUS & ") And "
                    ' Gratuity > 0 filters only this user list. The inner query sums every
                    ' matching row, and the row loop skips sums of zero or less.
                    strSQL &= "(((CreditCardTransactions.Gratuity)>0)  And ((Tickets.Void)=0) "
                    strSQL &= "And ((CreditCardTransactions.Void)=0)) GROUP BY Tickets.UserId;"
                Else
                    strTxt &= Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)

                    strSQL = "SELECT Tickets.UserId FROM Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId WHERE "
                    strSQL &= " (Tickets.TimeDateStamp >= " & strStartDateUS & " And Tickets.TimeDateStamp <= " & strEndDateUS & ") And "
                    strSQL &= "(((Transactions.GratuityAmount)>0)  And ((Tickets.Void)=0) And  (TransactionTypeId = 2 Or TransactionTypeId = 3 Or TransactionTypeId = 18) "
                    strSQL &= "And ((Transactions.Void)=0)) GROUP BY Tickets.UserId;"
                End If

            Else
                ' The manager queries require Archived = 0 on both the ticket and the payment row.
                If CreditCardHelpers.ccMethod() <> 0 Then
                    strSQL = "SELECT Tickets.UserId FROM Tickets INNER JOIN CreditCardTransactions ON Tickets.TicketId = CreditCardTransactions.TicketId WHERE "
                    strSQL &= "(((CreditCardTransactions.Gratuity)>0) And ((Tickets.Archived)=0) And ((Tickets.Void)=0) And ((CreditCardTransactions.Archived)=0) "
                    strSQL &= "And ((CreditCardTransactions.Void)=0)) GROUP BY Tickets.UserId;"
                Else
                    strSQL = "SELECT Tickets.UserId FROM Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId WHERE "
                    strSQL &= "(((Transactions.GratuityAmount)>0) And ((Tickets.Archived)=0) And ((Tickets.Void)=0) And ((Transactions.Archived)=0) And  "
                    strSQL &= "(TransactionTypeId = 2 Or TransactionTypeId = 3 Or TransactionTypeId = 18) "
                    strSQL &= "And ((Transactions.Void)=0)) GROUP BY Tickets.UserId;"
                End If
            End If


            'open sql connection to run SQL
            cnn = New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            ' A connection can serve only one open reader at a time, and dataReader holds cnn
            ' until the end. The inner commands therefore run on cnn2.
            cnn2 = New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            cnn.Open()
            cnn2.Open()
            Dim dbCommand As New SqlClient.SqlCommand(strSQL, cnn)

            dataReader = Await dbCommand.ExecuteReaderAsync

            ' With no users, the text holds only the optional date header and the closing line
            ' breaks.
            If dataReader.HasRows Then

                Dim sumAll As Double
                While Await dataReader.ReadAsync

                    '.Now do sql to get total sum of Gratuities for matrix subtotals this card type
                    If ManagerReport = False Then


                        If CreditCardHelpers.ccMethod() <> 0 Then
                            strSQL = "SELECT CreditCardTransactions.TroutD, CreditCardTransactions.TransactionId, Sum(CreditCardTransactions.Gratuity) AS SumOfGratuity, Tickets.TicketId "
                            strSQL &= "FROM Tickets INNER JOIN CreditCardTransactions ON Tickets.TicketId = CreditCardTransactions.TicketId "
                            strSQL &= "Where "
                            strSQL &= "(TransactionTypeId = 1 Or TransactionTypeId=4) And "
                            strSQL &= " (Tickets.TimeDateStamp >= " & strStartDateUS & " And Tickets.TimeDateStamp <= " & strEndDateUS & ") And "
                            ' UserId is converted to Int32 before it is concatenated, so only an
                            ' integer is placed into the SQL.
                            strSQL &= "((Tickets.Void = 0) And (CreditCardTransactions.Void = 0) And (Tickets.UserId = " & Convert.ToInt32(dataReader.Item("UserId")) & ")) "

                            ' Grouping by TroutD, TransactionId and TicketId yields one line per
                            ' transaction per ticket. For example, two tip rows of 2.00 and 1.50
                            ' with the same keys print as one 3.50 line.
                            strSQL &= "GROUP BY CreditCardTransactions.TroutD, CreditCardTransactions.TransactionId, Tickets.TicketId"

                        Else
                            strSQL = "SELECT Transactions.TransactionId, Sum(Transactions.GratuityAmount) AS SumOfGratuity, Tickets.TicketId "
                            strSQL &= "FROM Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId "
                            strSQL &= "Where "
                            strSQL &= " (Tickets.TimeDateStamp >= " & strStartDateUS & " And Tickets.TimeDateStamp <= " & strEndDateUS & ") And "
                            strSQL &= "(((Tickets.Void) = 0) And (TransactionTypeId = 2 Or TransactionTypeId = 3 Or TransactionTypeId = 18) And ((Transactions.Void) = 0) And ((Tickets.UserId) = " & Convert.ToInt32(dataReader.Item("UserId")) & ")) "
                            strSQL &= "GROUP BY Transactions.TransactionId, Tickets.TicketId;"
                        End If

                    Else
                        If CreditCardHelpers.ccMethod() <> 0 Then
                            strSQL = "SELECT CreditCardTransactions.TroutD, CreditCardTransactions.TransactionId, Sum(CreditCardTransactions.Gratuity) AS SumOfGratuity, Tickets.TicketId "
                            strSQL &= "FROM Tickets INNER JOIN CreditCardTransactions ON Tickets.TicketId = CreditCardTransactions.TicketId "
                            strSQL &= "Where (TransactionTypeId = 1 Or TransactionTypeId=4) And (((Tickets.Archived) = 0) And ((Tickets.Void) = 0) And ((CreditCardTransactions.Archived) = 0) And ((CreditCardTransactions.Void) = 0) And ((Tickets.UserId) = " & Convert.ToInt32(dataReader.Item("UserId")) & ")) "
                            strSQL &= "GROUP BY CreditCardTransactions.TroutD, CreditCardTransactions.TransactionId, Tickets.TicketId;"
                        Else
                            strSQL = "SELECT Transactions.TransactionId, Sum(Transactions.GratuityAmount) AS SumOfGratuity, Tickets.TicketId "
                            strSQL &= "FROM Tickets INNER JOIN Transactions ON Tickets.TicketId = Transactions.TicketId "
                            strSQL &= "Where (((Tickets.Archived) = 0) And (TransactionTypeId = 2 Or TransactionTypeId = 3 Or TransactionTypeId = 18) And ((Tickets.Void) = 0) And ((Transactions.Archived) = 0) And ((Transactions.Void) = 0) And ((Tickets.UserId) = " & Convert.ToInt32(dataReader.Item("UserId")) & ")) "
                            strSQL &= "GROUP BY Transactions.TransactionId, Tickets.TicketId;"
                        End If

                    End If

                    'open connection to run SQL
                    Dim dbCommand2 As New SqlClient.SqlCommand(strSQL, cnn2)

                    ' Each inner reader is closed at the end of the outer loop. Without that, the
                    ' next ExecuteReaderAsync on cnn2 would fail.
                    dataReader2 = Await dbCommand2.ExecuteReaderAsync

                    ' The user heading prints whenever inner rows exist, even if every sum later
                    ' proves to be zero or less.
                    If dataReader2.HasRows Then

                        Dim strUserName As String = Await Utilities.MiscUtilities.UserFullNameFirstLast(Convert.ToInt32(dataReader.Item("UserId")))
                        Dim sRight = "  " & UCase(strUserName)

                        ' The name, in upper case, goes on the left and "USER #id" goes on the
                        ' right.
                        strTxt &= MiniReportFormat.ExpandLineRpt(sRight, Await _translations.TranStr(1, "USER") & " #" & Convert.ToInt32(dataReader.Item("UserId"))) & vbCr
                        sRight = Nothing
                        ' The running total restarts for each user, so TOTAL covers only that
                        ' user's lines.
                        sumAll = 0

                        While dataReader2.Read()
                            ' If a row's sum is null, the conversion throws and only that row is
                            ' skipped.
                            Try
                                ' Only a positive sum is printed and added to the user's total.
                                If Convert.ToDouble(dataReader2.Item("SumOfGratuity")) > 0 Then

                                    If CreditCardHelpers.ccMethod() <> 0 Then
                                        strTxt &= MiniReportFormat.ExpandLineRpt("  " & Await _translations.TranStr(1, "ORDER") & " #" & Convert.ToString(dataReader2.Item("TicketId")) & "    " & Await _translations.TranStr(1, "TID") & " #" & Convert.ToString(dataReader2.Item("TransactionId")), FormatCurrency(dataReader2.Item("SumOfGratuity"))) & vbCr

                                    Else
                                        strTxt &= MiniReportFormat.ExpandLineRpt("  " & Await _translations.TranStr(1, "ORDER") & " #" & Convert.ToString(dataReader2.Item("TicketId")) & "    " & Await _translations.TranStr(1, "TID") & " #" & Convert.ToString(dataReader2.Item("TransactionId")), FormatCurrency(dataReader2.Item("SumOfGratuity"))) & vbCr
                                    End If


                                    ' For example, lines of 3.50 and 2.00 give a TOTAL of 5.50.
                                    sumAll += Convert.ToDouble(dataReader2.Item("SumOfGratuity"))

                                End If
                            Catch ex As Exception
                            End Try
                        End While

                        ' A user whose sums add to zero or less gets no total line.
                        If sumAll > 0 Then
                            strTxt &= MiniReportFormat.ExpandLineRpt(String.Empty, "________") & vbCr
                            strTxt &= MiniReportFormat.ExpandLineRpt(" ", "TOTAL: " & FormatCurrency(sumAll)) & vbCr
                        End If
                    End If

                    ' A dotted separator follows each user whose detail query returned rows.
                    If dataReader2.HasRows Then
                        strTxt &= MiniReportFormat.CenterLineRpt("....................................", 40) & vbCr
                    End If
                    dataReader2.Close()
                    dataReader2.Dispose()

                End While
            End If

            ' The outer reader is closed before the connections are closed.
            dataReader.Close()
            dbCommand.Dispose()

            cnn.Close()
            cnn.Dispose()

            cnn2.Close()
            cnn2.Dispose()


            ' The two trailing line breaks leave a blank line before the next section.
            strTxt &= vbCr & vbCr
            '.................................................

            Dim report As New MiniReportInfo

            ' Sql holds the last query assigned to strSQL. That is the last user's detail query,
            ' or the user-list query if no users were found.
            report.Sql = strSQL
            report.ReportText = strTxt

            Return report
        Catch ex As Exception
            '------------------------------------------
            ' report error
            '------------------------------------------
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        Finally
            ' These run even after a normal return. Disposing again after the earlier Close and
            ' Dispose calls has no further effect.
            If dataReader2 IsNot Nothing Then dataReader2.Dispose()
            If dataReader IsNot Nothing Then dataReader.Dispose()
            If cnn IsNot Nothing Then cnn.Dispose()
            If cnn2 IsNot Nothing Then cnn2.Dispose()
        End Try

    End Function

End Class
