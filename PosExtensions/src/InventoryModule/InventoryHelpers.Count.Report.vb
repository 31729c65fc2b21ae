' Builds an HTML inventory count report for one business day and looks up the stocked quantity and
' weighted average unit cost of an inventory item from the InventoryReceived table. The report
' method works out a day window from the query date and business day start time, writes translated
' headings, then adds one table row per item returned by InventoryCountReportDataT. Each lookup
' method opens its own SQL connection and runs a parameterized aggregate query. All three methods
' log any exception and return a fallback value instead of throwing.
Imports System.Net
Imports System.Text.Json
Imports LormeTia
Imports LormeTia.Enums
Imports PosExtensions.Common
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace InventoryModule
Partial Public Class InventoryHelpers
	''' <summary>
	''' Create an html string representing an inventory count report
	''' </summary>
	''' <param name="queryDate">The date the report is created for</param>
	''' <param name="businessDayStartTime">Business day start time</param>
	Public Shared Async Function InventoryCountReport(queryDate As Date, businessDayStartTime As DateTime) As Task(Of String)
		Try
			Dim reportStartDate = CDate(PosExtensions.Utilities.DateTimeHelpers.CalculateStartTime(queryDate, businessDayStartTime))
			' 86399 seconds is one day minus one second, so a 06:00 start gives a window ending at
			' 05:59:59 the next day.
			Dim reportEndDate = reportStartDate.AddSeconds(86399)

			Dim html = "<!DOCTYPE html>" &
						"<html>" &
						"<body>"

			html &= HtmlTableStyle()
			html &= Await ReportHeader()

			html &= "<h3 align=""center"">" & Await _translations.TranStr(eScreenID.InventoryModule, "Inventory Status") & "</h3>"
			html &= "<h5 align=""center"">" & CDate(PosExtensions.Utilities.DateTimeHelpers.CalculateStartTime(queryDate, businessDayStartTime)) & " - " & reportEndDate & "</h5><br />"

			html &= "<table width=""100%"">"
			html &= "<tr>"
			html &= "<th width=""20%"">" & Await _translations.TranStr(eScreenID.InventoryModule, "Item") & "</th>"
			html &= "<th width=""20%"">" & Await _translations.TranStr(eScreenID.InventoryModule, "Initial Quantity") & "</th>"
			html &= "<th width=""20%"">" & Await _translations.TranStr(eScreenID.InventoryModule, "Purchases") & "</th>"
			html &= "<th width=""20%"">" & Await _translations.TranStr(eScreenID.InventoryModule, "Adjustments") & "</th>"
			html &= "<th width=""20%"">" & Await _translations.TranStr(eScreenID.InventoryModule, "Final Inventory") & "</th>"
			html &= "</tr>"

			' Every cell value is HTML-encoded, so item names containing characters such as < or &
			' show as text instead of markup.
			For Each item In Await InventoryCountReportDataT(queryDate, businessDayStartTime, False)
				html &= "<tr>"
				html &= "<td>"
				html &= WebUtility.HtmlEncode(item.ItemName)
				html &= "</td>"
				html &= "<td>"
				html &= WebUtility.HtmlEncode(item.InitialQuantity)
				html &= "</td>"
				html &= "<td>"
				html &= WebUtility.HtmlEncode(item.Purchases)
				html &= "</td>"
				html &= "<td>"
				html &= WebUtility.HtmlEncode(item.Adjustments)
				html &= "</td>"
				html &= "<td>"
				html &= WebUtility.HtmlEncode(item.FinalInventory)
				html &= "</td>"
				html &= "</tr>"
			Next

			html &= "</table>"

			html &= "</body></html>"

			Return html
		Catch ex As Exception
			WriteErrorLog(ex)
			' On failure the caller gets a plain error string instead of an HTML document.
			Return "report error " & ex.Message
		End Try
	End Function

	''' <summary>
	''' Returns the current quantity of a stocked inventory item
	''' </summary>
	Public Shared Async Function GetInventoryItemQuantityRemaining(inventoryItemId As Integer) As Task(Of Double)
		Try
			Dim qtyRemaining As Double = 0
			Dim sqlQuery As String = "Select Sum(QtyRemaining) as RemainingQuantity " &
									 "From InventoryReceived " &
									 "Where InventoryItemId= @InventoryItemId"

			Dim conn = New SqlClient.SqlConnection(ConnectionString.ConnString(False))
			conn.Open()
			Dim cmd = New SqlClient.SqlCommand(sqlQuery, conn)
			cmd.Parameters.AddWithValue("@InventoryItemId", inventoryItemId)
			Dim reader = Await cmd.ExecuteReaderAsync
			Do While Await reader.ReadAsync()
				' The aggregate yields a single row, and a null sum from an item with no receipts
				' becomes 0 through the default.
				qtyRemaining = DbHelpers.DoubleOrDefault(reader("RemainingQuantity"), 0)
			Loop
			reader.Close()
			cmd.Dispose()
			conn.Close()
			conn.Dispose()

			Return qtyRemaining
		Catch ex As Exception
			WriteErrorLog(ex)
			Return 0
		End Try
	End Function

	Public Shared Async Function GetInventoryItemUnitCost(inventoryItemId As Integer) As Task(Of Double)

		Try
			' An id of 0 returns 0 without touching the database.
			If inventoryItemId = 0 Then Return 0

			Dim unitCost As Double = 0

			' The result is a quantity-weighted average: 10 units at 2 and 30 units at 4 give (20
			' + 120) / 40 = 3.5.
			Dim sqlQuery As String = "Select Sum(UnitCost*QtyRemaining) as AvgCost, Sum(QtyRemaining) as QtyTotal " &
									  "From InventoryReceived "
			' Only receipts that still have stock and a positive cost count toward the average.
			sqlQuery &= "Where QtyRemaining>0 And UnitCost > 0 And InventoryItemId= @InventoryItemId"

			Using conn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
				''----- open SQL connection
				Await conn.OpenAsync()

				Using cmd As New SqlClient.SqlCommand(sqlQuery, conn)
					cmd.Parameters.AddWithValue("@InventoryItemId", inventoryItemId)

					Using reader = Await cmd.ExecuteReaderAsync
						'---- lookup the avg cost of all the items in stock
						Do While Await reader.ReadAsync
							Dim avgCost As Double = DbHelpers.DoubleOrDefault(reader("AvgCost"), 0)
							Dim qtyTotal As Double = DbHelpers.DoubleOrDefault(reader("QtyTotal"), 0)
							' With no matching receipts both sums are null and read as 0, so the
							' cost comes from DefaultInventoryItemUnitCost instead.
							If avgCost > 0 AndAlso qtyTotal > 0 Then
								unitCost = CDbl(reader("AvgCost")) / CDbl(reader("QtyTotal"))
							Else
								unitCost = Await DefaultInventoryItemUnitCost(inventoryItemId)
							End If
						Loop
					End Using

				End Using

			End Using

			Return unitCost
		Catch ex As Exception
			WriteErrorLog(ex)
			Return 0
		End Try

	End Function

End Class
End Namespace
