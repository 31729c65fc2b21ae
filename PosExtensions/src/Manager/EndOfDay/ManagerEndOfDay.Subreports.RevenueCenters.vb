' Builds end-of-day report text that breaks sales down by revenue center.
' SalesByRevenueCenterReport loads the revenue centers and sums net line sales for each one. It
' then sums lines with no center as "unassigned" and appends a grand total.
' GetGroupedItemsByRevenueCenterAndItemType lists item totals for one center and item type,
' returning both the text and a subtotal. Both methods apply the same filter: positive price, not
' archived, not void, ItemStatusId not 3, and optionally no unsettled delayed orders. Any
' exception is logged and yields an empty result.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers

Namespace Manager.EndOfDay
	Partial Public Class ManagerEndOfDay

		'Breakdown
		Private Shared Async Function SalesByRevenueCenterReport(ByVal includeScheduledOrders As Boolean) As Task(Of String)
			Try
				Dim dataResult = Await OrderEntry.GetRevenueCenters("")
				Dim rcTotal As Double = 0
				Dim functionReturnValue As String = String.Empty
				Dim printRc As Boolean
				Dim conn As SqlConnection
				Dim cmd As SqlCommand
				Dim reader As SqlDataReader

				' The header and the RevenueCentersFix call happen only when at least one center
				' exists. The header is still discarded later if no query returns rows.
				If dataResult.Count() > 0 Then
					functionReturnValue &= vbCr & MiniReportFormat.SubreportHeader(Await _translations.TranStr(eScreenID.EndShift, "SUBTOTAL BY REVENUE CENTER")) & vbCr
					Await _revenueCenterHelpers.RevenueCentersFix(False, "", "")
				End If

				For Each revenueCenter In dataResult
					'Individual Sales
					Dim sqlCmd As String = "Select ((TicketDetails.Price* TicketDetails.Quantity)-TicketDetails.PreTaxDiscountAmount-TicketDetails.LineItemDiscountAmount) AS SumOfPrice "
					sqlCmd &= "From Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "
					sqlCmd &= "Where (TicketDetails.Price>0) And (Tickets.Archived = 0) AND (Tickets.Void = 0) "
					sqlCmd &= "And (TicketDetails.ItemStatusId <> 3) And (RevenueCenterId = @RevenueCenterId)"
					If Not includeScheduledOrders Then
						' A delayed order counts only once it is settled. DelayOrder=0 always
						' passes, while a nonzero DelayOrder passes only when Settled is nonzero.
						sqlCmd &= " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
					End If
					System.Console.WriteLine(Environment.NewLine & Environment.NewLine & sqlCmd & Environment.NewLine & Environment.NewLine)
					Dim salesSubTotal As Double = 0
					conn = New SqlConnection(ConnString(False))
					conn.Open()
					cmd = New SqlCommand(sqlCmd, conn)
					cmd.Parameters.AddWithValue("@RevenueCenterId", revenueCenter.RevenueCenterId)
					reader = Await cmd.ExecuteReaderAsync()
					' A center whose query returns no rows prints no line and leaves printRc
					' unchanged.
					If reader.HasRows Then
						printRc = True
						Do While Await reader.ReadAsync()
							salesSubTotal += Convert.ToDouble(reader("SumOfPrice"))
						Loop
						rcTotal += salesSubTotal
						functionReturnValue &= MiniReportFormat.ExpandLineRpt("   " & revenueCenter.RevenueCenter1, Microsoft.VisualBasic.Strings.FormatCurrency(salesSubTotal, -1, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)) & vbCr
					End If
					' The connection, command and reader variables are reused on every pass, so
					' each pass closes its own before the next one opens.
					cmd.Dispose()
					reader.Close()
					conn.Close()
					conn.Dispose()
				Next revenueCenter

				' Non-Assigned
				Dim sqlQuery As String = "Select ((TicketDetails.Price * TicketDetails.Quantity)-TicketDetails.PreTaxDiscountAmount-TicketDetails.LineItemDiscountAmount) AS SumOfPrice "
				sqlQuery &= "From Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "
				' Lines with RevenueCenterId zero or negative count as unassigned. Lines whose
				' RevenueCenterId is NULL match neither this query nor the per-center one.
				sqlQuery &= "Where (TicketDetails.Price>0) And (Tickets.Archived = 0) AND (Tickets.Void = 0) AND (TicketDetails.ItemStatusId <> 3) And (RevenueCenterId <= 0) "
				If Not includeScheduledOrders Then
					sqlQuery &= " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
				End If
				Dim itemSubTotal As Double = 0
				conn = New SqlConnection(ConnString(False))
				conn.Open()
				cmd = New SqlCommand(sqlQuery, conn)
				reader = Await cmd.ExecuteReaderAsync()
				If reader.HasRows Then
					printRc = True
					Do While Await reader.ReadAsync()
						itemSubTotal += Convert.ToDouble(reader("SumOfPrice"))
					Loop
					rcTotal += itemSubTotal
					' A non-positive unassigned sum is still added to the total and still sets
					' printRc, but it gets no line of its own.
					If itemSubTotal > 0 Then
						functionReturnValue &= MiniReportFormat.ExpandLineRpt("   " & Await _translations.TranStr(eScreenID.EndShift, "UNASSIGNED"), Microsoft.VisualBasic.Strings.FormatCurrency(itemSubTotal, -1, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)) & vbCr
					End If
				End If
				cmd.Dispose()
				reader.Close()
				conn.Close()
				conn.Dispose()

				' If no query returned rows, the whole string, header included, is replaced with
				' empty, so the caller can skip the section.
				If printRc Then ' Show total
					functionReturnValue &= MiniReportFormat.ExpandLineRpt(String.Empty, "==========") & vbCr
					' FormatCurrency with -1 digits uses the regional default number of decimal
					' places.
					functionReturnValue &= MiniReportFormat.ExpandLineRpt(String.Empty, Microsoft.VisualBasic.Strings.FormatCurrency(rcTotal, -1, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault))
					functionReturnValue &= vbCr
				Else
					functionReturnValue = String.Empty
				End If
				Return functionReturnValue
			Catch ex As Exception
				' A failure part way through discards any text already built.
				WriteErrorLog(ex, NameOf(SalesByRevenueCenterReport))
				Return String.Empty
			End Try
		End Function

		Private Shared Async Function GetGroupedItemsByRevenueCenterAndItemType(ByVal revenueCenter As RevenueCenter, ByVal itemType As ItemType, ByVal includeScheduledOrders As Boolean) As Task(Of ReportResult)
			Try
				' Grouping is by item name only, so the same name across many tickets merges into
				' one line, sorted alphabetically.
				Dim sqlCmd As String = "SELECT TicketDetails.ItemName, SUM(TicketDetails.Quantity) AS TotalQuantity, SUM(TicketDetails.Price * TicketDetails.Quantity - TicketDetails.PreTaxDiscountAmount - TicketDetails.LineItemDiscountAmount) AS SumOfPrice FROM Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketID WHERE (TicketDetails.Price > 0) AND (Tickets.Archived = 0) AND (Tickets.Void = 0) AND (TicketDetails.ItemStatusId <> 3) AND (TicketDetails.RevenueCenterID = @RevenueCenterId) AND (TicketDetails.ItemTypeId = @ItemTypeId) "
				If Not includeScheduledOrders Then
					sqlCmd += "AND (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
				End If
				sqlCmd += "GROUP BY TicketDetails.ItemName ORDER BY TicketDetails.ItemName"
				Using conn As New SqlConnection(ConnString(False))
					Await conn.OpenAsync()
					Using cmd As New SqlCommand(sqlCmd, conn)
						cmd.Parameters.AddWithValue("@RevenueCenterId", revenueCenter.RevenueCenterId)
						cmd.Parameters.AddWithValue("@ItemTypeId", itemType.ItemTypeId)
						Using reader = Await cmd.ExecuteReaderAsync()
							Dim sbItemList As New Text.StringBuilder
							Dim subTotal As Double = 0
							If reader.HasRows Then
								Do While Await reader.ReadAsync()
									Dim itemName As String = reader("ItemName").ToString()
									Dim totalQuantity As Integer = Convert.ToInt32(reader("TotalQuantity"))
									Dim sumOfPrice As Double = Convert.ToDouble(reader("SumOfPrice"))
									subTotal += sumOfPrice
									' Each line shows the name with its quantity and the net
									' amount, for example "   Burger (3)" followed by the
									' formatted sum.
									sbItemList.AppendLine(MiniReportFormat.ExpandLineRpt(String.Format("   {0} ({1})", itemName, totalQuantity), Microsoft.VisualBasic.Strings.FormatCurrency(sumOfPrice, -1, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault, Microsoft.VisualBasic.TriState.UseDefault)))
								Loop
							End If
							' Total is the sum of the listed item amounts, ready for the caller to
							' add to its own totals.
							Return New ReportResult With {.ReportText = sbItemList.ToString(), .Total = subTotal}
						End Using
					End Using
				End Using
			Catch ex As Exception
				WriteErrorLog(ex, NameOf(GetGroupedItemsByRevenueCenterAndItemType))
				' A zero total and empty text let the caller keep summing without a special case
				' for errors.
				Return New ReportResult With {.ReportText = String.Empty, .Total = 0}
			End Try
		End Function
	End Class
End Namespace
