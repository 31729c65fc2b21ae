' Lists tickets that are voided and carry a nonzero RefundId, giving the order number and type,
' server, refunding user, refund reason and ticket amount for each, followed by a report total.
' The amount is an SQL expression whose optional terms are stripped by text replacement according
' to the include flags and vatTax. managerReport picks either a date-range filter or all
' non-archived tickets.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Utilities

Partial Public Class MiniReports

	Public Shared Async Function RefundsReport(managerReport As Boolean, strStartDateUS As String, strEndDateUS As String, strStartDateLocal As String, strEndDateLocal As String, vatTax As Boolean,
		miniReportHeaderText As MiniReportHeaderText, includeGratuities As Boolean, includeDeliveryCharges As Boolean, includeSurcharges As Boolean) As Task(Of MiniReportInfo)

		Try

			Dim strSql As String = String.Empty,
				strReportText As String = vbCr,
				total As Double = 0.0

			'managerReport specifies all Zed reports for the server, not just the server's own checks
			If managerReport = False Then
				strReportText &= Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)

				' The later Replace calls look for the exact fragments "+[GratuityAmount]",
				' "+[DeliveryCharge]", "+[SurchargeAmount]" and "+[Tax1]+[Tax2]+[Tax3]", so both
				' branches must keep these fragments written exactly this way.
				strSql = "SELECT OrderTypeId,UserId,TicketId, ([Subtotal]-[Discount]+[Tax1]+[Tax2]+[Tax3]+[SurchargeAmount]+[DeliveryCharge]+[GratuityAmount]) As TicketAmount, "
				strSql &= "VoidReasonId, VoidUserId, RefundId From Tickets Where Void <> 0 And RefundId <> 0 And "
				strSql &= " (TimeDateStamp >= " & strStartDateUS & " And TimeDateStamp <= " & strEndDateUS & ")"
			Else
				strSql = "SELECT OrderTypeId, UserId, TicketId, ([Subtotal]-[Discount]+[Tax1]+[Tax2]+[Tax3]+[SurchargeAmount]+[DeliveryCharge]+[GratuityAmount]) As TicketAmount, "
				strSql &= "VoidReasonId, VoidUserId, RefundId From Tickets Where Archived = 0 And Void <> 0 And RefundId <> 0"
			End If

			' Each flag removes one term. For example, subtotal 50, discount 5, taxes 4 and
			' gratuity 6 give 55 with everything included, 49 without gratuity, and 45 when vatTax
			' also drops the taxes.
			If includeGratuities = False Then strSql = strSql.Replace("+[GratuityAmount]", String.Empty)
			If includeDeliveryCharges = False Then strSql = strSql.Replace("+[DeliveryCharge]", String.Empty)
			If includeSurcharges = False Then strSql = strSql.Replace("+[SurchargeAmount]", String.Empty)
			If vatTax = True Then strSql = strSql.Replace("+[Tax1]+[Tax2]+[Tax3]", String.Empty)

			Using _connRead As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
				_connRead.Open()
				Dim cmdRd As New SqlCommand(strSql, _connRead)   'SQL query
				Using myReader As SqlDataReader = Await cmdRd.ExecuteReaderAsync
					If myReader.HasRows Then
						'put the info from the database into a string to be printed
						Do While Await myReader.ReadAsync
							' The running total adds the same TicketAmount that is printed on each
							' TOTAL line.
							total += CDbl(myReader("TicketAmount"))
							strReportText &= vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(Enums.eScreenID.ReportEnglish, "ORDER") & "# " & CStr(myReader("TicketId")), Await _miniReportHelpers.GetOrderTypeNameFromID(CInt(myReader("OrderTypeId"))))
							strReportText &= vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(Enums.eScreenID.ReportEnglish, "SERVER") & ":", Await MiscUtilities.UserFirstLastInitial(CInt(myReader("UserId"))))
							' VoidUserId is shown as the refunding user, while UserId is printed
							' as the server.
							strReportText &= vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(Enums.eScreenID.ReportEnglish, "REFUND BY") & ":", Await MiscUtilities.UserFirstLastInitial(CInt(myReader("VoidUserId"))))
							strReportText &= vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(Enums.eScreenID.ReportEnglish, "REASON") & ":", Await TempRoutinesNeedToUpdate.RefundReasonFromRefundId(CInt(myReader("RefundId"))))
							strReportText &= vbCr & MiniReportFormat.ExpandLineRpt(" " & Await _translations.TranStr(Enums.eScreenID.ReportEnglish, "TOTAL") & ":", Microsoft.VisualBasic.Strings.FormatCurrency(CDbl(myReader("TicketAmount")))) & vbCr
						Loop

						' The total block is printed only when the sum is positive, so refunds
						' that add up to zero or less get no total.
						If total > 0 Then
							'subtotal
							strReportText &= vbCr & MiniReportFormat.DashedLineRpt() & vbCr
							strReportText &= MiniReportFormat.ExpandLineRpt("     " & Await _translations.TranStr(Enums.eScreenID.ReportEnglish, "REPORT TOTAL"), Microsoft.VisualBasic.Strings.FormatCurrency(total)) & vbCr & MiniReportFormat.DashedLineRpt() & vbCr
						End If
					Else
						' With no rows, this centred message stands in place of the list.
						strReportText &= vbCr & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(Enums.eScreenID.ReportEnglish, "NO REFUNDS FOUND"), 40)
					End If

					myReader.Close()
					cmdRd.Dispose()
					_connRead.Close()
					_connRead.Dispose()
				End Using
			End Using

			strReportText &= vbCr

			Return New MiniReportInfo With {.Sql = strSql, .ReportText = strReportText}

		Catch ex As Exception
			SettingsHelpers.ErrorLog.WriteErrorLog(ex)
			Return Nothing
		End Try

	End Function

End Class
