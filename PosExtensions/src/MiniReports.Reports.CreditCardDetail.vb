' Builds the text of a credit card detail mini report. It first takes the totals section from
' CreditCardTotalsReport, then appends one block for each non-voided payment row read from SQL
' Server. ManagerReport chooses between a date-bounded query and one limited to unarchived rows.
' ccMethod() chooses between CreditCardTransactions joined to its type names and the general
' Transactions table. The row formatting must follow that same choice, because each branch reads
' columns that only its own query returns. The result carries the report text and the detail
' query, and any failure outside a single row is logged and yields Nothing.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Devices
Imports LormeTia
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports SettingsHelpers.ConnectionString

Partial Public Class MiniReports


	''' <summary>
	''' Returns Nothing rather than throwing when anything outside the per-row loop fails. That
	''' includes a Nothing result from CreditCardTotalsReport, since reading its ReportText would
	''' then raise and land in the outer Catch. strStartDateUS and strEndDateUS are spliced unquoted
	''' into the SQL text, so they must arrive already written as SQL date literals. The Local pair
	''' is only passed on to the totals report.
	''' </summary>
	Public Shared Async Function CreditCardDetailReport(ManagerReport As Boolean, strStartDateUS As String, strEndDateUS As String, strStartDateLocal As String, strEndDateLocal As String, VatTax As Boolean, MiniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)

		Dim strCCPayment As String
		Dim strRpt As String
		Dim MRReportInfo As MiniReportInfo

		Try
			strCCPayment = String.Empty
			' The report opens with a carriage return, and every row block below also starts with
			' one, so blocks are separated by a blank line.
			strRpt = vbCr


			MRReportInfo = Await CreditCardTotalsReport(ManagerReport, strStartDateUS, strEndDateUS, strStartDateLocal, strEndDateLocal, VatTax, MiniReportHeaderText)
			strRpt = strRpt & MRReportInfo.ReportText

			' A non-manager report limits rows to the given TimeDateStamp range, inclusive at both
			' ends; a manager report instead takes every unarchived row with no date bound.
			If ManagerReport = False Then
				' With a non-zero ccMethod() the Datacap branch and the other branch build
				' identical text against CreditCardTransactions; only a zero method reads the
				' Transactions table.
				If CreditCardHelpers.ccMethod() <> 0 Then
					If CreditCardHelpers.ccMethod() = CreditCardHelpers.tCCProcessingMethod.ccDatacap Then
						strCCPayment = "SELECT CreditCardTransactions.TicketId, CreditCardTransactions.TransactionId, CreditCardTransactions.CardIssuer, CreditCardTransactionTypes.CCTransactionTypeAbb, CreditCardTransactions.TroutD, CreditCardTransactions.TxAmount, CreditCardTransactions.Gratuity "
						strCCPayment = strCCPayment & "FROM CreditCardTransactionTypes INNER JOIN CreditCardTransactions ON CreditCardTransactionTypes.CCTransactionTypeId = CreditCardTransactions.TransactionTypeId "
						strCCPayment = strCCPayment & "WHERE CreditCardTransactions.Void = 0  " & "And CreditCardTransactions.TimeDateStamp >= " & strStartDateUS & " And CreditCardTransactions.TimeDateStamp <= " & strEndDateUS
						strCCPayment = strCCPayment & " And (TransactionTypeId=1 Or TransactionTypeId=5)  " & "ORDER BY CreditCardTransactions.TransactionId, CreditCardTransactions.TicketId, "
						strCCPayment = strCCPayment & "CreditCardTransactionTypes.CCTransactionType, CreditCardTransactions.TroutD;"
					Else
						strCCPayment = "SELECT CreditCardTransactions.TicketId, CreditCardTransactions.TransactionId, CreditCardTransactions.CardIssuer, CreditCardTransactionTypes.CCTransactionTypeAbb, CreditCardTransactions.TroutD, CreditCardTransactions.TxAmount, CreditCardTransactions.Gratuity "
						strCCPayment = strCCPayment & "FROM CreditCardTransactionTypes INNER JOIN CreditCardTransactions ON CreditCardTransactionTypes.CCTransactionTypeId = CreditCardTransactions.TransactionTypeId "
						strCCPayment = strCCPayment & "WHERE CreditCardTransactions.Void = 0  " & "And CreditCardTransactions.TimeDateStamp >= " & strStartDateUS & " And CreditCardTransactions.TimeDateStamp <= " & strEndDateUS
						strCCPayment = strCCPayment & " And (TransactionTypeId=1 Or TransactionTypeId=5)  " & "ORDER BY CreditCardTransactions.TransactionId, CreditCardTransactions.TicketId, "
						strCCPayment = strCCPayment & "CreditCardTransactionTypes.CCTransactionType, CreditCardTransactions.TroutD;"

					End If
				Else
					' The Transactions query returns BankCheckNumber, Amount, GratuityAmount and
					' ExtAuthCode, the columns the zero-method formatting below reads.
					strCCPayment = "SELECT TicketId, BankCheckNumber, Amount, GratuityAmount, TransactionTypeId, TransactionId, ExtAuthCode  "
					strCCPayment = strCCPayment & "FROM Transactions Where Void = 0 And (TransactionTypeId = 2 Or TransactionTypeId = 3 Or TransactionTypeId = 18)   "
					strCCPayment = strCCPayment & "And TimeDateStamp >= " & strStartDateUS & " And TimeDateStamp <= " & strEndDateUS
					strCCPayment = strCCPayment & " ORDER BY TransactionId, TicketId "
				End If
			Else
				If CreditCardHelpers.ccMethod() <> 0 Then
					If CreditCardHelpers.ccMethod() = CreditCardHelpers.tCCProcessingMethod.ccDatacap Then
						strCCPayment = "SELECT CreditCardTransactions.TicketId, CreditCardTransactions.TransactionId, CreditCardTransactions.CardIssuer, CreditCardTransactionTypes.CCTransactionTypeAbb, CreditCardTransactions.TroutD, CreditCardTransactions.TxAmount, CreditCardTransactions.Gratuity "
						strCCPayment = strCCPayment & "FROM CreditCardTransactionTypes INNER JOIN CreditCardTransactions ON CreditCardTransactionTypes.CCTransactionTypeId = CreditCardTransactions.TransactionTypeId "
						strCCPayment = strCCPayment & "WHERE CreditCardTransactions.Archived = 0 And CreditCardTransactions.Void = 0  And (TransactionTypeId=1 Or TransactionTypeId=5) "
						strCCPayment = strCCPayment & "ORDER BY CreditCardTransactions.TransactionId, CreditCardTransactions.TicketId, "
						strCCPayment = strCCPayment & "CreditCardTransactionTypes.CCTransactionType"
					Else
						strCCPayment = "Select CreditCardTransactions.TicketId, CreditCardTransactions.TransactionId, CreditCardTransactions.CardIssuer, CreditCardTransactionTypes.CCTransactionTypeAbb, CreditCardTransactions.TroutD, CreditCardTransactions.TxAmount, CreditCardTransactions.Gratuity "
						strCCPayment = strCCPayment & "FROM CreditCardTransactionTypes INNER JOIN CreditCardTransactions On CreditCardTransactionTypes.CCTransactionTypeId = CreditCardTransactions.TransactionTypeId "
						strCCPayment = strCCPayment & "WHERE CreditCardTransactions.Archived = 0 And CreditCardTransactions.Void = 0  And (TransactionTypeId=1 Or TransactionTypeId=5) "
						strCCPayment = strCCPayment & "ORDER BY CreditCardTransactions.TransactionId, CreditCardTransactions.TicketId, "
						strCCPayment = strCCPayment & "CreditCardTransactionTypes.CCTransactionType"
					End If
				Else
					strCCPayment = "Select TicketId, BankCheckNumber, Amount, GratuityAmount, TransactionTypeId, TransactionId, ExtAuthCode "
					strCCPayment = strCCPayment & "FROM Transactions WHERE Archived = 0 And Void = 0 And (TransactionTypeId = 2 Or TransactionTypeId = 3 Or TransactionTypeId = 18)  ORDER BY TransactionId, TicketId"
				End If
			End If

			Using ObjCnnPayment = New SqlClient.SqlConnection(ConnString(False))
				ObjCnnPayment.Open()
				Dim CmdReportPayment = New SqlClient.SqlCommand(strCCPayment, ObjCnnPayment)

				' The reader stays open until the loop finishes, so every translation and helper
				' await inside the loop runs while the connection is held.
				Dim RecPayment = Await CmdReportPayment.ExecuteReaderAsync

				If RecPayment.HasRows = True Then
					Do While Await RecPayment.ReadAsync
						' An exception on one row is swallowed and the loop moves on to the next
						' row. Lines already appended for that row stay in the text, so a block
						' can be cut short.
						Try
							' This check must agree with the one that chose the query, because
							' CCTransactionTypeAbb, CardIssuer, TxAmount and Gratuity exist only
							' in the CreditCardTransactions result.
							If CreditCardHelpers.ccMethod() <> 0 Then
								' POSTAUTH and GRATUITY rows show only the gratuity, prefixed with
								' a plus sign. Other rows show amount plus gratuity: for example,
								' TxAmount 20.00 and Gratuity 3.50 print as 23.50 in the current
								' culture's currency format.
								If Convert.ToString(RecPayment.Item("CCTransactionTypeAbb")) = "POSTAUTH" Or Convert.ToString(RecPayment.Item("CCTransactionTypeAbb")) = "GRATUITY" Then

									strRpt = strRpt & vbCr & MiniReportFormat.ExpandLineRpt("  " & Await _translations.TranStr(LormeTia.Enums.eScreenID.Order, "Order") & "# " & Convert.ToString(RecPayment.Item("TicketId")), Strings.UCase(Convert.ToString(RecPayment.Item("CardIssuer"))) & " " & Convert.ToString(RecPayment.Item("CCTransactionTypeAbb"))) & vbCr
									strRpt = strRpt & MiniReportFormat.ExpandLineRpt("  CC Trans# " & Convert.ToString(RecPayment.Item("TransactionId")), "+" & FormatCurrency(RecPayment.Item("Gratuity"))) & vbCr
								Else
									strRpt = strRpt & vbCr & MiniReportFormat.ExpandLineRpt("  " & Await _translations.TranStr(LormeTia.Enums.eScreenID.Order, "Order") & "# " & Convert.ToString(RecPayment.Item("TicketId")), Strings.Trim(Strings.UCase(Convert.ToString(RecPayment.Item("CardIssuer")))) & " " & Convert.ToString(RecPayment.Item("CCTransactionTypeAbb"))) & vbCr
									strRpt = strRpt & MiniReportFormat.ExpandLineRpt("  CC Trans# " & Convert.ToString(RecPayment.Item("TransactionId")), FormatCurrency(Convert.ToDouble(RecPayment.Item("TxAmount")) + Convert.ToDouble(RecPayment.Item("Gratuity")))) & vbCr
								End If
							Else
								' Zero-method rows get four lines: order number with the
								' transaction type name and the card type looked up from
								' BankCheckNumber, then transaction id with auth code, then
								' subtotal beside gratuity, then total. For Amount 40.00 and
								' GratuityAmount 6.00 the total line shows 46.00.
								strRpt = strRpt & vbCr & MiniReportFormat.ExpandLineRpt("  " & Await _translations.TranStr(LormeTia.Enums.eScreenID.Order, "ORDER") & "# " & Convert.ToString(RecPayment.Item("TicketId")), Await _miniReportHelpers.TransactionTypeNameFromTransactionTypeId(Convert.ToInt32(RecPayment.Item("TransactionTypeId"))) & "-" & Await _miniReportHelpers.sCardType(Convert.ToInt32(RecPayment.Item("BankCheckNumber")))) & vbCr
								strRpt = strRpt & MiniReportFormat.ExpandLineRpt("  CC Trans# " & Convert.ToString(RecPayment.Item("TransactionId")), Await _translations.TranStr(LormeTia.Enums.eScreenID.Order, "AUTH CODE") & "-" & Convert.ToString(RecPayment.Item("ExtAuthCode"))) & vbCr
								strRpt = strRpt & MiniReportFormat.ExpandLineRpt("  " & Await _translations.TranStr(LormeTia.Enums.eScreenID.Order, "SUBTOTAL") & " " & FormatCurrency(RecPayment.Item("Amount")) & " ", Await _translations.TranStr(LormeTia.Enums.eScreenID.Order, "GRATUITY") & " " & FormatCurrency(RecPayment.Item("GratuityAmount"))) & vbCr
								strRpt = strRpt & MiniReportFormat.ExpandLineRpt("  " & Await _translations.TranStr(LormeTia.Enums.eScreenID.Order, "TOTAL"), FormatCurrency(Convert.ToDouble(RecPayment.Item("Amount")) + Convert.ToDouble(RecPayment.Item("GratuityAmount")))) & vbCr

							End If

						Catch ex As Exception
						End Try
					Loop
				End If

				RecPayment.Close()
				CmdReportPayment.Dispose()
				ObjCnnPayment.Close()
				ObjCnnPayment.Dispose()
			End Using

			' Two carriage returns end the report, whether or not any detail rows were written.
			strRpt = strRpt & vbCr & vbCr

			' Sql holds only the detail query; the totals query used for the first section is not
			' carried in the result.
			Dim MRInfo As New LormeTia.MiniReportInfo With {.Sql = strCCPayment, .ReportText = strRpt}
			Return MRInfo
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			Return Nothing
		End Try
	End Function

End Class
