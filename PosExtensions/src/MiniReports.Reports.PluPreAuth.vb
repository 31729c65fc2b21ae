' Builds two printable mini reports from SQL Server queries, each returning the query text and the
' report text in a MiniReportInfo, or Nothing after the exception is logged. PLUList reads every
' menu item with a positive PLU and writes one line per item, with the name and PLU swapped
' depending on the sort order. PreAuthReport reads non-archived, non-voided card transactions of
' type 4, optionally limited to a date range. It asks mPreAuths.PreAuthClosed about each one, so
' only those still open are printed.
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Partial Public Class MiniReports

    ''' <summary>
    ''' The text starts with one carriage return and gains one carriage-return-terminated line per
    ''' row, so a reader with no rows yields a report holding only that leading carriage return and
    ''' no "none found" message.
    ''' </summary>
    Shared Async Function PLUList(sortByPLU As Boolean, managerReport As Boolean, strStartDateUS As String, strEndDateUS As String, strStartDateLocal As String, strEndDateLocal As String, vatTax As Boolean, miniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)
        Try
            Dim reportInfo As MiniReportInfo
            Dim strSql As String = String.Empty
            Dim oReader As SqlClient.SqlDataReader
            Dim myCommand As SqlClient.SqlCommand
            Dim myConnection As SqlClient.SqlConnection
            Dim strLine As String = vbCr

            strLine = vbCr
            strSql = "Select ItemName, Price, PLU From regularMenu Where PLU > 0 Order By ItemName Asc"
            ' The PLU sort is made by replacing the text "ItemName Asc" in the query, so any
            ' change to the ORDER BY wording above makes this silently fall back to sorting by
            ' name.
            If sortByPLU Then strSql = strSql.Replace("ItemName Asc", "PLU Asc")
            myConnection = New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            Using myConnection
                myConnection.Open()

                myCommand = New SqlClient.SqlCommand(strSql, myConnection)
                oReader = Await myCommand.ExecuteReaderAsync

                If oReader.HasRows Then
                    Do While Await oReader.ReadAsync
                        If sortByPLU Then
                            ' In PLU order the left side is three spaces, the PLU through
                            ' FiveDigitNumber, ">  " and the upper-cased name, with the price
                            ' formatted as currency on the right.
                            strLine &= MiniReportFormat.ExpandLineRpt("   " & _miniReportHelpers.FiveDigitNumber(CInt(oReader("PLU"))) & ">  " & UCase(CStr(oReader("ItemName"))),
                                                     FormatCurrency(oReader("Price"))) & vbCr
                        Else
                            ' In name order the two fields swap: the name goes through
                            ' FifteenDigitItemName first, the PLU follows the marker, and the name
                            ' keeps its stored case.
                            strLine &= MiniReportFormat.ExpandLineRpt("   " & _miniReportHelpers.FifteenDigitItemName(CStr(oReader("ItemName"))) & ">  " & _miniReportHelpers.FiveDigitNumber(CInt(oReader("PLU"))),
                                                     FormatCurrency(CDbl(oReader("Price")))) & vbCr
                        End If
                    Loop
                    strLine &= vbCr & vbCr
                End If
                ' The Using block still disposes the connection if an exception skips these
                ' explicit close calls.
                oReader.Close()
                myCommand.Dispose()
                myConnection.Close()
                myConnection.Dispose()
            End Using

            reportInfo = New MiniReportInfo With {.Sql = strSql, .ReportText = strLine}

            Return reportInfo
        Catch ex As Exception
            ' Failures end here, such as an unreachable database or a null PLU, name or price that
            ' CInt, CStr or CDbl cannot convert, so callers must expect Nothing.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Each open pre-authorisation takes two report lines plus a blank line; closed ones are
    ''' skipped after an awaited per-transaction check made while the reader is still open.
    ''' </summary>
    Shared Async Function PreAuthReport(ManagerReport As Boolean, strStartDateUS As String, strEndDateUS As String, strStartDateLocal As String, strEndDateLocal As String, VatTax As Boolean, MiniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)
        Try
            Dim reportInfo As MiniReportInfo
            Dim strLine As String = "" & vbCr
            Dim strSql As String = String.Empty
            Dim oReader As SqlClient.SqlDataReader
            Dim myCommand As SqlClient.SqlCommand
            Dim myConnection As SqlClient.SqlConnection
            Dim AnyOpenPreauths As Boolean = False

            ' Only the non-manager report prints the date range and filters by it; the US date
            ' strings are pasted into the SQL text as given, so they must already be valid SQL
            ' date literals including any quotes.
            If ManagerReport = False Then
                strLine &= Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)
                strSql = "SELECT CreditCardTransactions.TicketId, " &
                         "CreditCardTransactions.CardIssuer, " &
                         "CreditCardTransactionTypes.CCTransactionTypeAbb, " &
                         "CreditCardTransactions.TroutD, " &
                         "CreditCardTransactions.TransactionId, " &
                         "CreditCardTransactions.TxAmount " &
                         "FROM CreditCardTransactionTypes INNER JOIN CreditCardTransactions ON CreditCardTransactionTypes.CCTransactionTypeId = CreditCardTransactions.TransactionTypeId " &
                         "Where (TimeDateStamp >= " & strStartDateUS & " " &
                         "And TimeDateStamp <= " & strEndDateUS & ") And " &
                         "CreditCardTransactions.Archived = 0 And CreditCardTransactions.Void = 0  And CreditCardTransactions.TransactionTypeId = 4 " &
                         "ORDER BY CreditCardTransactions.TransactionId, CreditCardTransactions.TicketId, " &
                         "CreditCardTransactionTypes.CCTransactionType, CreditCardTransactions.TroutD;"
            Else
                ' The manager version has no date filter and no date heading, covering every
                ' non-archived, non-voided transaction of type 4.
                strSql = "SELECT CreditCardTransactions.TicketId, " &
                     "CreditCardTransactions.CardIssuer, " &
                     "CreditCardTransactionTypes.CCTransactionTypeAbb, " &
                     "CreditCardTransactions.TroutD, " &
                     "CreditCardTransactions.TransactionId, " &
                     "CreditCardTransactions.TxAmount " &
                     "FROM CreditCardTransactionTypes INNER JOIN CreditCardTransactions ON CreditCardTransactionTypes.CCTransactionTypeId = CreditCardTransactions.TransactionTypeId " &
                     "WHERE CreditCardTransactions.Archived = 0 And CreditCardTransactions.Void = 0  And CreditCardTransactions.TransactionTypeId = 4 " &
                     "ORDER BY CreditCardTransactions.TransactionId, CreditCardTransactions.TicketId, " &
                     "CreditCardTransactionTypes.CCTransactionType, CreditCardTransactions.TroutD;"
            End If

            myConnection = New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            Using myConnection
                myConnection.Open()
                myCommand = New SqlClient.SqlCommand(strSql, myConnection)
                oReader = Await myCommand.ExecuteReaderAsync
                Using oReader
                    If oReader.HasRows Then
                        Do While Await oReader.ReadAsync
                            ' PreAuthClosed is asked with the TransactionId; a False result marks
                            ' at least one open entry, which later suppresses the "NO OPEN
                            ' PREAUTHS" message.
                            If Await mPreAuths.PreAuthClosed((CInt(oReader("TransactionId")))) = False Then
                                AnyOpenPreauths = True
                                ' The first line puts the translated "Order" label and ticket
                                ' number on the left, and the upper-cased card issuer joined by
                                ' "-" to the type abbreviation on the right.
                                strLine &= vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.CollectMoney, "Order") & " " & CStr(oReader("TicketId")),
                                                         UCase(CStr(oReader("CardIssuer"))) & "-" & CStr(oReader("CCTransactionTypeAbb"))) & vbCr
                                strLine &= MiniReportFormat.ExpandLineRpt("  >Transaction #" & CStr(oReader("TransactionId")), FormatCurrency(oReader("TxAmount"))) & vbCr & vbCr
                            End If
                        Loop
                        ' Rows can exist while every pre-authorisation is already closed, so the
                        ' same centred message as the empty case is printed here.
                        If AnyOpenPreauths = False Then strLine &= vbCr & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.CollectMoney, "NO OPEN PREAUTHS"), 40)
                    Else
                        strLine &= vbCr & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.CollectMoney, "NO OPEN PREAUTHS"), 40)
                    End If

                    oReader.Close()
                    myCommand.Dispose()
                    myConnection.Close()
                    myConnection.Dispose()
                End Using
            End Using

            strLine &= vbCr & vbCr
            reportInfo = New MiniReportInfo With {.Sql = strSql, .ReportText = strLine}
            Return reportInfo
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function


End Class
