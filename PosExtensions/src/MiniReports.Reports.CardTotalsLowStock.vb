' Builds two plain-text mini reports: card sales totals grouped by card type, and inventory items
' whose remaining stock is below their reorder level. Each function assembles a SQL string, reads
' the rows with a SqlDataReader on its own connection, and appends fixed-width lines through
' ExpandLineRpt. Each returns the report text and the SQL it ran in a MiniReportInfo. Each
' function catches any exception, logs it with ErrorLog and returns Nothing, so callers must
' handle a Nothing result.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports PosExtensions.Common
Imports PosExtensions.MiniReportFormat
Imports SettingsHelpers
Imports Translations

Partial Public Class MiniReports

#Region "Credit Card Totals Report"
    ''' <summary>
    ''' The SQL depends on two things: the ManagerReport flag, and the card processing method.
    ''' Non-manager reports filter on the given date range. Manager reports drop the dates and count
    ''' only rows with Archived = 0. The date strings go into the SQL text unchanged, so they must
    ''' already be in a form the server accepts as a value.
    ''' </summary>
    Public Shared Async Function CreditCardTotalsReport(ManagerReport As Boolean, strStartDateUS As String, strEndDateUS As String, strStartDateLocal As String, strEndDateLocal As String, VatTax As Boolean, MiniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)
        Try
            Dim sqlcmd As String = String.Empty
            ' The text starts with a carriage return, and every later line is prefixed with vbCr,
            ' so lines are separated by CR only.
            Dim rptStr As String = vbCr
            ' Adds up TotalAmount from every row, whatever the query, and feeds the TOTAL footer.
            Dim Total As Double = 0
            If ManagerReport = False Then
                rptStr &= Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)
                ' Two different settings are read here. ccMethod decides the None and Datacap
                ' cases, while CCProcessingMethod decides InternalAll. InternalAll is tested
                ' first, so it wins even when ccMethod is Datacap.
                If CreditCardHelpers.ccMethod() = CreditCardHelpers.tCCProcessingMethod.ccNone Then
                    ' Amount plus GratuityAmount is summed, so tips are part of each card total.
                    sqlcmd = "Select BankCheckNumber, Sum([Amount]+[GratuityAmount]) As TotalAmount FROM Transactions "
                    sqlcmd &= "Where Void = 0 And (TimeDateStamp >= " & strStartDateUS & " And TimeDateStamp <= " & strEndDateUS & ") And "
                    ' Without card processing, totals come from Transactions grouped by
                    ' BankCheckNumber, which the row loop turns into a card type name; this
                    ' date-range query counts archived and current rows, as the card queries do.
                    sqlcmd &= "(TransactionTypeId  = 2 Or TransactionTypeId = 3 Or TransactionTypeId = 18) Group By BankCheckNumber"

                Else
                    ' Internal processing counts only transaction type 5.
                    If CreditCardHelpers.CCProcessingMethod() = CreditCardHelpers.tCCProcessingMethod.ccInternalAll Then
                        sqlcmd = "Select CardIssuer, Count (CardIssuer) As TxCount, Sum([TxAmount]+[Gratuity]) As TotalAmount FROM CreditCardTransactions "
                        ' BETWEEN includes both ends, which matches the >= and <= form used in the
                        ' Transactions query.
                        sqlcmd &= "Where Void = 0 And TimeDateStamp between " & strStartDateUS
                        sqlcmd &= " And " & strEndDateUS & " And "
                        '2015.05.19 added sale to report, COMMENTED OUT PREAUTH
                        sqlcmd &= "(TransactionTypeId=5) "
                        sqlcmd &= "GROUP BY CardIssuer"
                    Else  'USE ccMethod, external, if external are used then datacap cc processing
                        ' Datacap adds type 14 to types 1 and 5.
                        If CreditCardHelpers.ccMethod() = CreditCardHelpers.tCCProcessingMethod.ccDatacap Then
                            sqlcmd = "Select CardIssuer, Count (CardIssuer) As TxCount, Sum([TxAmount]+[Gratuity]) As TotalAmount FROM CreditCardTransactions "
                            sqlcmd &= "Where Void = 0 And TimeDateStamp between " & strStartDateUS
                            sqlcmd &= " And " & strEndDateUS & " And "
                            '2015.05.19 added sale to report, COMMENTED OUT PREAUTH
                            sqlcmd &= "(TransactionTypeId =1 Or TransactionTypeId=5 Or TransactionTypeId= 14) "
                            sqlcmd &= "GROUP BY CardIssuer"

                        Else
                            ' Any other external method counts types 1 and 5 only.
                            sqlcmd = "Select CardIssuer, Count (CardIssuer) As TxCount, Sum([TxAmount]+[Gratuity]) As TotalAmount FROM CreditCardTransactions "
                            sqlcmd &= "Where Void = 0 And TimeDateStamp between " & strStartDateUS
                            sqlcmd &= " And " & strEndDateUS & " And "
                            '2015.05.19 added sale to report, COMMENTED OUT PREAUTH
                            sqlcmd &= "(TransactionTypeId =1 Or TransactionTypeId=5 ) "
                            sqlcmd &= "GROUP BY CardIssuer"
                        End If
                    End If
                End If

            Else 'MANAGER
                ' Manager totals have no date filter, only Archived = 0.
                If CreditCardHelpers.ccMethod() = CreditCardHelpers.tCCProcessingMethod.ccNone Then
                    sqlcmd = "Select BankCheckNumber, Sum([Amount]+[GratuityAmount]) As TotalAmount FROM Transactions "
                    sqlcmd &= "Where Void = 0 And (TransactionTypeId  = 2 Or TransactionTypeId = 3 Or TransactionTypeId = 18) And Archived = 0 And Void = 0 Group By BankCheckNumber"
                Else
                    If CreditCardHelpers.CCProcessingMethod() = CreditCardHelpers.tCCProcessingMethod.ccInternalAll Then
                        sqlcmd = "Select CreditCardTransactions.CardIssuer,  Count (CardIssuer) As TxCount,  Sum([TxAmount]+[Gratuity]) As TotalAmount FROM CreditCardTransactions "
                        sqlcmd &= "Where Void = 0 And Archived = 0 And"
                        '2015.05.19 added sale to report, COMMENTED OUT PREAUTH
                        sqlcmd &= "(TransactionTypeId=5 ) GROUP BY CreditCardTransactions.CardIssuer "
                    ElseIf CreditCardHelpers.ccMethod() = CreditCardHelpers.tCCProcessingMethod.ccDatacap Then
                        sqlcmd = "Select CreditCardTransactions.CardIssuer, Count (CardIssuer) As TxCount, Sum([TxAmount]+[Gratuity]) As TotalAmount FROM CreditCardTransactions "
                        sqlcmd &= "Where Void = 0 And Archived = 0 And "
                        '2015.05.19 added sale to report, COMMENTED OUT PREAUTH
                        sqlcmd &= "(TransactionTypeId =1 Or TransactionTypeId=5 Or TransactionTypeId= 14) GROUP BY CreditCardTransactions.CardIssuer "
                    Else
                        ' The manager fallback also counts type 4, which the non-manager fallback
                        ' leaves out.
                        sqlcmd = "Select CreditCardTransactions.CardIssuer, Count (CardIssuer) As TxCount, Sum([TxAmount]+[Gratuity]) As TotalAmount FROM CreditCardTransactions "
                        sqlcmd &= "Where Void = 0 And Archived = 0 And "
                        '2015.05.19 added sale to report, COMMENTED OUT PREAUTH
                        sqlcmd &= "(TransactionTypeId =1 Or TransactionTypeId=4 Or TransactionTypeId=5) GROUP BY CreditCardTransactions.CardIssuer "
                    End If
                End If
            End If
            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()

                Using cmd As New SqlCommand(sqlcmd, conn)
                    Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        ' With no rows, nothing is appended and Total stays 0, so the footer is
                        ' skipped. The report then holds only the date range, or a single CR for
                        ' managers.
                        If dr.HasRows Then
                            Dim index As Integer
                            While Await dr.ReadAsync()
                                ' Card-table rows show the issuer and a count. Transactions rows
                                ' have no count, so their BankCheckNumber is converted to an
                                ' integer and turned into a name by sCardType.
                                If CreditCardHelpers.ccMethod() <> CreditCardHelpers.tCCProcessingMethod.ccNone Then
                                    If index = 1 Then
                                        If CreditCardHelpers.CCProcessingMethod() = CreditCardHelpers.tCCProcessingMethod.ccInternalAll Then
                                            'Preauth was removed from report we no longer need to state that
                                            rptStr &= vbCr & CenterLineRpt(Await _translations.TranStr(eScreenID.ReportsScreen, "OPEN PREAUTHS Not INCLUDED"), 40) & vbCr
                                        End If
                                    End If
                                    ' For example, issuer VISA with TxCount 3 and total 45.5 gives
                                    ' "  VISA (3)" on the left and 45.5 as currency on the right,
                                    ' using the current culture's format.
                                    rptStr &= vbCr & ExpandLineRpt("  " & Convert.ToString(dr("CardIssuer")) & " (" & dr("TxCount").ToString() & ")", FormatCurrency(dr("TotalAmount")))
                                Else
                                    rptStr &= vbCr & ExpandLineRpt("  " & Await _miniReportHelpers.sCardType(Convert.ToInt32(dr("BankCheckNumber"))), FormatCurrency(Convert.ToDouble(dr("TotalAmount"))))
                                End If
                                Total += Convert.ToDouble(dr("TotalAmount"))
                            End While
                        End If
                        ' The footer appears only for a positive grand total, so a total of zero
                        ' or below prints no TOTAL line.
                        If Total > 0 Then
                            ' The underscore line and the overline line on the next row form a
                            ' double rule above the total.
                            rptStr &= vbCr & ExpandLineRpt(String.Empty, "________") & vbCr
                            rptStr &= ExpandLineRpt(String.Empty, "¯¯¯¯¯¯¯¯") & vbCr
                            rptStr &= ExpandLineRpt(" ", "TOTAL: " & FormatCurrency(Total)) & vbCr
                        End If
                        dr.Close()
                        cmd.Dispose()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using
            ' The SQL is returned with the text, so the caller receives the exact query that
            ' produced the report.
            Return New MiniReportInfo With {.Sql = sqlcmd, .ReportText = rptStr}
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        ' Reached only after an exception has been logged.
        Return Nothing
    End Function

#End Region

#Region "InventoryLowStock"
    ''' <summary>
    ''' Sums the remaining quantity of every received lot per item and lists only the items below
    ''' their reorder level. The date and flag parameters do not enter the query.
    ''' </summary>
    Public Shared Async Function InventoryLowStock(managerReport As Boolean, startDateUS As String, endDateUS As String, startDateLocal As String, endDateLocal As String, vatTax As Boolean, miniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)
        Try
            Dim sql As String = String.Empty
            Dim rptStr As String = vbCr
            sql = "Select Inventory.InventoryId, Inventory.ItemName, SUM(InventoryReceived.QtyRemaining) AS SumOfQtyRemaining, Inventory.ReorderLevel, Inventory.MaximumQuantity "
            ' The INNER JOIN drops items that have no InventoryReceived rows, so such items never
            ' appear, even with zero stock.
            sql &= "From Inventory INNER JOIN InventoryReceived ON Inventory.InventoryId = InventoryReceived.InventoryItemId "
            ' Grouping also by InventoryId keeps items that share a name on separate lines, and
            ' the lines are ordered alphabetically by name.
            sql &= "GROUP BY Inventory.ItemName, Inventory.ReorderLevel, Inventory.MaximumQuantity, Inventory.InventoryId ORDER BY Inventory.ItemName "
            Dim sDots As String
            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()

                Using cmd As New SqlCommand(sql, conn)
                    Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        If dr.HasRows Then
                            ' The heading is written whenever any inventory row exists, even if no
                            ' item turns out to be below its reorder level.
                            rptStr &= vbCr & ExpandLineRpt(String.Empty, Await _translations.TranStr(eScreenID.ReportsScreen, "IN STOCK/REORDER LEVEL")) & vbCr
                            While Await dr.ReadAsync()
                                If DbHelpers.IsDBNullStd(dr("ItemName")) = False Then
                                    ' Names longer than 18 characters are cut to 18 and marked
                                    ' with dots. A 25-character name prints as its first 18
                                    ' characters plus "...", 21 characters in all.
                                    If Len(dr("ItemName")) > 18 Then
                                        sDots = "..."
                                    Else
                                        sDots = String.Empty
                                    End If
                                    ' The test is strictly less-than, so stock equal to the
                                    ' reorder level is not listed. With 4 remaining and a level of
                                    ' 5, the line reads "4.00/5.00" followed by the unit
                                    ' abbreviation. A NULL ReorderLevel throws and the report
                                    ' returns Nothing.
                                    If Convert.ToDouble(dr("SumOfQtyRemaining")) < Convert.ToDouble(dr("ReorderLevel")) Then
                                        ' GetInvUnitAbb runs once for each listed item, adding an
                                        ' awaited lookup per line.
                                        rptStr &= vbCr & ExpandLineRpt(" " & Left(Convert.ToString(dr("ItemName")), 18) & sDots, FormatNumber(Convert.ToDouble(dr("SumOfQtyRemaining")), 2) & "/" & FormatNumber(Convert.ToDouble(dr("ReorderLevel")), 2) & " " & Await _miniReportHelpers.GetInvUnitAbb(Convert.ToInt32(dr("InventoryId"))))
                                    End If
                                End If
                            End While
                            ' The dashed closing line is written only when the query returned
                            ' rows.
                            rptStr &= vbCr & DashedLineRpt() & vbCr
                        End If
                        dr.Close()
                        cmd.Dispose()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using
            ' Two carriage returns end the report whether or not any rows were found.
            rptStr &= vbCr & vbCr
            Return New MiniReportInfo With {.Sql = sql, .ReportText = rptStr}
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return Nothing
    End Function
#End Region


End Class
