' Builds two plain-text sections of the end-of-day report: a tax summary over ticket totals and a
' per-type transactions summary. Each function opens its own connection, runs one aggregate query,
' and formats the results into currency lines with ExpandLineRpt under a translated
' SubreportHeader. Lines are joined with vbCr, and each section ends with a rule line and a grand
' total. If any exception occurs, the function logs it and returns an empty string, so that
' section is omitted.
Imports System.Data.SqlClient
Imports LormeTia.Enums
Imports PosExtensions.Common
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay

	''' <summary>
	''' Returns the TAX COLLECTED section. The flags change the SQL text before it runs.
	''' </summary>
	Private Shared Async Function TaxCollectedReport(vatTax As Boolean, includeScheduledOrders As Boolean, includeGratuities As Boolean) As Task(Of String)
	' Tax collected Report
		Try
			Dim sqlCmd As SqlCommand
			Dim sqlDr As SqlDataReader
			Dim taxCollectedStr As String = String.Empty
			Dim sql As String

			' There is no GROUP BY, so the query returns a single row, and its sums are NULL when
			' no tickets match.
			sql = "SELECT Sum(Tickets.Tax1) AS SumOfTax1, Sum(Tickets.Tax2) AS SumOfTax2, Sum(Tickets.Tax3) AS SumOfTax3, "
			sql += "Sum(Tickets.Subtotal+GratuityAmount+SurchargeAmount+DeliveryCharge-Discount) AS SumOfSubtotal From Tickets "
			sql += "WHERE (Tickets.Void=0) AND (Tickets.Archived=0) "
			' scheduled orders check
			If includeScheduledOrders = False Then sql += " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
			Dim totalTax As Double = 0
			' include or not the Gratuity
			If includeGratuities = False Then sql = sql.Replace("+GratuityAmount", String.Empty)
			' adjust tax field for vatTax
			If vatTax = True Then sql = sql.Replace("+[Tax1]+[Tax2]+[Tax3]", String.Empty)
			Using connection As New SqlConnection(ConnectionString.ConnString(False))
				connection.Open()
				sqlCmd = New SqlCommand(sql, connection)
				sqlDr = Await sqlCmd.ExecuteReaderAsync
				Do While Await sqlDr.ReadAsync
					' DoubleOrDefault turns the NULL sums of an empty day into 0, so the section
					' is skipped instead of printing zeros.
					If DbHelpers.DoubleOrDefault(sqlDr.Item("SumOfSubtotal"), 0) > 0 Then
						taxCollectedStr += vbCr & SubreportHeader(Await _translations.TranStr(eScreenID.EndOfDay, "TAX COLLECTED")) & vbCr
						' With VAT, the subtotal already includes tax, so the tax is subtracted
						' for display. For example, a subtotal of 108 with Tax1 of 8 prints 100.
						If vatTax = True Then
							taxCollectedStr += ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.EndOfDay, "SUBTOTAL (LESS TAX)"), FormatCurrency(Convert.ToDouble(sqlDr.Item("SumOfSubtotal")) -
											(Convert.ToDouble(sqlDr.Item("SumOfTax1")) + Convert.ToDouble(sqlDr.Item("SumOfTax2")) + Convert.ToDouble(sqlDr.Item("SumOfTax3"))))) & vbCr
						Else
							taxCollectedStr += ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.EndOfDay, "SALES SUBTOTAL"), FormatCurrency(Convert.ToDouble(sqlDr.Item("SumOfSubtotal")))) & vbCr
						End If
						' Both branches make the grand total include tax. With VAT, 108 stays 108;
						' without VAT, a subtotal of 100 plus Tax1 of 8 also gives 108.
						If vatTax = True Then
							totalTax += Convert.ToDouble(sqlDr.Item("SumOfSubtotal"))
						Else
							totalTax += Convert.ToDouble(sqlDr.Item("SumOfSubtotal")) + Convert.ToDouble(sqlDr.Item("SumOfTax1")) + Convert.ToDouble(sqlDr.Item("SumOfTax2")) + Convert.ToDouble(sqlDr.Item("SumOfTax3"))
						End If
						If Convert.ToDouble(sqlDr.Item("SumOfTax1")) > 0 Then
							taxCollectedStr += ExpandLineRpt("   " & Await GetTaxAbbreviation(1), FormatCurrency(sqlDr.Item("SumOfTax1"))) & vbCr
						End If
						If Convert.ToDouble(sqlDr.Item("SumOfTax2")) > 0 Then
							taxCollectedStr += ExpandLineRpt("   " & Await GetTaxAbbreviation(2), FormatCurrency(sqlDr.Item("SumOfTax2"))) & vbCr
						End If
						If Convert.ToDouble(sqlDr.Item("SumOfTax3")) > 0 Then
							taxCollectedStr += ExpandLineRpt("   " & Await GetTaxAbbreviation(3), FormatCurrency(sqlDr.Item("SumOfTax3"))) & vbCr
						End If
						taxCollectedStr += ExpandLineRpt(String.Empty, "==========") & vbCr
						taxCollectedStr += ExpandLineRpt(String.Empty, FormatCurrency(totalTax))
						taxCollectedStr += vbCr
					End If
				Loop
				sqlCmd.Dispose()
				sqlDr.Close()
				connection.Close()
				connection.Dispose()
			End Using
			Return taxCollectedStr
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			Return String.Empty
		End Try
	End Function

	''' <summary>
	''' Returns the TRANSACTIONS SUMMARY section, with one count-and-amount line per transaction
	''' type followed by optional discount and fee lines.
	''' </summary>
	Private Shared Async Function TransactionsReport() As Task(Of String)
		Try
			Dim sqlCmd As SqlCommand
			Dim sqlDr As SqlDataReader
			Dim transactionsStr As String = String.Empty
			Dim txtType As String
			Dim sqlStatement As String
			Dim totalTx As Double = 0

			sqlStatement = "SELECT Count(Transactions.TransactionId) AS CountOfTxID, Transactions.TransactionTypeId, TransactionTypes.TransactionType, "
			sqlStatement += "Sum(Transactions.Amount) AS SumOfTxAmount, Sum(Transactions.CashDiscount) As SumOfCashDiscount, "
			sqlStatement += "Sum(Transactions.CreditCardFees) As SumOfCreditCardFees  "
			sqlStatement += "FROM TransactionTypes INNER JOIN Transactions ON TransactionTypes.TransactionTypeId = Transactions.TransactionTypeId "
			sqlStatement += "Where (Transactions.Archived = 0) And (Transactions.Void = 0) "
			sqlStatement += "GROUP BY Transactions.TransactionTypeId, TransactionTypes.TransactionType;"
			Using connection As New SqlConnection(ConnectionString.ConnString(False))
				connection.Open()
				sqlCmd = New SqlCommand(sqlStatement, connection)
				sqlDr = Await sqlCmd.ExecuteReaderAsync
				' The HasRows check keeps the header from printing when there are no transactions,
				' so an empty day returns an empty string.
				If sqlDr.HasRows Then
					transactionsStr += vbCr & SubreportHeader(Await _translations.TranStr(eScreenID.EndOfDay, "TRANSACTIONS SUMMARY")) & vbCr
					Do While Await sqlDr.ReadAsync
						txtType = sqlDr.Item("TransactionType")
						' The grand total nets each type as amount plus cash discount minus card
						' fees, treating NULL sums as 0. For example, 50 + 2 - 1.50 gives 50.50.
						totalTx += CDbl(sqlDr.Item("SumOfTxAmount")) + DbHelpers.DoubleOrDefault(sqlDr.Item("SumOfCashDiscount"), 0) - DbHelpers.DoubleOrDefault(sqlDr.Item("SumOfCreditCardFees"), 0)
						transactionsStr += ExpandLineRpt("   " & txtType & "(" & Convert.ToString(sqlDr.Item("CountOfTxID")) & ")", FormatCurrency(sqlDr.Item("SumOfTxAmount"))) & vbCr
						If Not IsDBNull(sqlDr.Item("SumOfCashDiscount")) AndAlso sqlDr.Item("SumOfCashDiscount") > 0 Then
							transactionsStr += ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.EndOfDay, "CASH DISCOUNTS"), FormatCurrency(DbHelpers.DoubleOrDefault(sqlDr.Item("SumOfCashDiscount"), 0))) & vbCr
						End If
						If Not IsDBNull(sqlDr.Item("SumOfCreditCardFees")) AndAlso sqlDr.Item("SumOfCreditCardFees") > 0 Then
							' Fees are printed with a leading minus because they are subtracted in
							' the total above.
							transactionsStr += ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.EndOfDay, "CREDIT CARD FEES"), "-" & FormatCurrency(DbHelpers.DoubleOrDefault(sqlDr.Item("SumOfCreditCardFees"), 0))) & vbCr
						End If
					Loop
					transactionsStr += ExpandLineRpt(String.Empty, "==========") & vbCr
					transactionsStr += ExpandLineRpt(String.Empty, FormatCurrency(totalTx))
					transactionsStr += vbCr
				End If
				sqlCmd.Dispose()
				sqlDr.Close()
				connection.Close()
				connection.Dispose()
			End Using
			Return transactionsStr
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			Return String.Empty
		End Try
	End Function

End Class
End Namespace
