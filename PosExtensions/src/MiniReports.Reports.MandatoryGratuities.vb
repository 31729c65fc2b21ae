Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports PosExtensions.Utilities
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Strings

Partial Public Class MiniReports

	''' <summary>
	''' Create REPORT of gratuities charged (Grand Totals Report) (PPS).
	''' </summary>
	''' <param name="ManagerReport">Boolean: TRUE = Manager Report; FALSE = Management Report</param>
	''' <param name="strStartDateUS">Starting date and time of report (US format)</param>
	''' <param name="strEndDateUS">Ending date and time of report (US format)</param>
	''' <param name="strStartDateLocal">Starting date and time of report (Locale format)</param>
	''' <param name="strEndDateLocal">Ending date and time of report (Locale format)</param>
	''' <param name="MiniReportHeaderText">User supplied text to be displayed at start of the report.</param>
	''' <returns>Narrative and SQL code used to generate data for report for printing and inclusion in report history.</returns>
	Public Shared Async Function MandatoryGratuities(ManagerReport As Boolean, strStartDateUS As String, strEndDateUS As String, strStartDateLocal As String, strEndDateLocal As String, VatTax As Boolean, MiniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)

		Dim MRpt As MiniReportInfo
		Dim SqlConn As SqlConnection = Nothing
		Dim SqlConn2 As SqlConnection = Nothing

		Try

			Const LineFeed As String = vbCr
			Dim sbMiniReport As String = LineFeed

			Dim CurrGratuitiesSubTotal As Double
			Dim GrandTotalGrats As Double

			Dim SqlCmd As SqlClient.SqlCommand

			Dim SqlCmd2 As New SqlCommand

			Dim TicketRdr2 As SqlDataReader

			Dim WhereCondition As String = String.Empty
			Dim WhereCondition2 As String = String.Empty

			Dim TranName As String

			Dim NoOfOrigis As Integer

			CurrGratuitiesSubTotal = 0
			GrandTotalGrats = 0

			WhereCondition = String.Empty

			NoOfOrigis = 0

			'Create SQL statement.
			If ManagerReport Then
				WhereCondition = "SELECT DISTINCT UserId From Tickets Where GratuityAmount > 0 And Void = 0 And Archived = 0"

			Else
				WhereCondition = "SELECT DISTINCT UserId From Tickets Where GratuityAmount > 0 And Void = 0 And " & "TimeDateStamp Between " & strStartDateUS & " And " & strEndDateUS

				'Get locale specific start and end dates to be printed on report.
				sbMiniReport = sbMiniReport & Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)

			End If

			'Open SQL connections.
			SqlConn = New SqlClient.SqlConnection(ConnectionString.ConnString(False))
			SqlConn.Open()

			SqlConn2 = New SqlClient.SqlConnection(ConnectionString.ConnString(False))
			SqlConn2.Open()

			'Get Order Users
			SqlCmd = New SqlClient.SqlCommand(WhereCondition, SqlConn)
			Dim TicketsRdr As SqlDataReader = Await SqlCmd.ExecuteReaderAsync

			Do While Await TicketsRdr.ReadAsync

				If ManagerReport Then
					'Get Gratuities
					WhereCondition2 = "SELECT TicketId, GratuityAmount, UserId From Tickets Where GratuityAmount > 0 And Void = 0 And Archived = 0 " & " And UserId = " & TicketsRdr.Item("UserId").ToString
				Else
					'Get Gratuities
					WhereCondition2 = "SELECT TicketId, GratuityAmount, UserId From Tickets Where GratuityAmount > 0 And Void = 0" & " And UserId = " & TicketsRdr.Item("UserId").ToString & " And TimeDateStamp Between " & strStartDateUS & " And " & strEndDateUS

				End If

				'Get Gratuities
				SqlCmd2 = New SqlCommand(WhereCondition2, SqlConn2)
				TicketRdr2 = Await SqlCmd2.ExecuteReaderAsync

				NoOfOrigis = 0

				If TicketRdr2.HasRows Then

					Do While TicketRdr2.Read
						NoOfOrigis = NoOfOrigis + 1
						If NoOfOrigis = 1 Then

							'Get the opened by user 
							sbMiniReport = sbMiniReport & MiniReportFormat.CenterLineRpt(Await PosExtensions.Utilities.MiscUtilities.UserFullName(Convert.ToInt32(TicketRdr2("UserId"))), 40) & vbCr

						End If

						'These are the orders that included a gratuity charge.
						TranName = Await _translations.TranStr(eScreenID.Micros3700, "ORDER")
						sbMiniReport = sbMiniReport & MiniReportFormat.ExpandLineRpt("   (" & NoOfOrigis.ToString & ") " & TranName & " " & Convert.ToInt32(TicketRdr2("TicketId")), FormatNumber(TicketRdr2("GratuityAmount"), 2)) & vbCr

						'Add this order to the Currency Gratuities Subtotal
						CurrGratuitiesSubTotal = CurrGratuitiesSubTotal + Convert.ToDouble(TicketRdr2("GratuityAmount"))

					Loop

					'Get Order Gratuities Total (Person)
					TranName = Await _translations.TranStr(eScreenID.Micros3700, "TOTAL")
					sbMiniReport = sbMiniReport & MiniReportFormat.ExpandLineRpt("         ", TranName & " (" & NoOfOrigis.ToString & "):  " & FormatNumber(CurrGratuitiesSubTotal, 2)) & vbCr & vbCr

				End If

				'Update Gratuities Grand Totals
				GrandTotalGrats = GrandTotalGrats + CurrGratuitiesSubTotal

				'Reset Gratuities Sub-Totals
				CurrGratuitiesSubTotal = 0

				'Close reader
				TicketRdr2.Close()

			Loop

			If GrandTotalGrats > 0 Then
				'Get All Employees Gratuities Total (All Employees)
				sbMiniReport = sbMiniReport & MiniReportFormat.DashedLineRpt() & vbCr

				TranName = Await _translations.TranStr(eScreenID.Micros3700, "ALL EMPLOYEES")
				sbMiniReport = sbMiniReport & MiniReportFormat.ExpandLineRpt("         ", TranName & ":  " & FormatCurrency(GrandTotalGrats)) & vbCr & vbCr

			End If

			TicketsRdr.Close()
			SqlCmd.Dispose()
			SqlConn.Close()
			SqlConn.Dispose()
			SqlCmd2.Dispose()
			SqlConn2.Close()
			SqlConn2.Dispose()

			MRpt = New MiniReportInfo With
			{
				.Sql = WhereCondition & vbCr & WhereCondition2,
				.ReportText = sbMiniReport
			}

		Catch ex As Exception
			SettingsHelpers.ErrorLog.WriteErrorLog(ex)
			MRpt = Nothing

		Finally
			If SqlConn IsNot Nothing Then SqlConn.Dispose()
			If SqlConn2 IsNot Nothing Then SqlConn2.Dispose()

		End Try

		Return MRpt

	End Function


End Class
