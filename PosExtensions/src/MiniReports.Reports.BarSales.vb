' Builds the plain-text bar sales mini report. One query totals bar items per user and tax rate,
' counting item types 3 and 9 on tickets that are not void and whose item status is not 3. The
' rows are then summed per user into an array indexed by user id, and each user with a positive
' total is printed as one formatted line. Settings read before the query decide whether tax is
' added back and whether bartenders are left out. Manager reports ignore the date range and take
' only unarchived tickets. A helper strips surrounding single quotes from the US date strings
' before they are bound as parameters.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports PosExtensions.Utilities

Partial Public Class MiniReports
	Public Shared Async Function BarSalesReport(ByVal ManagerReport As Boolean, ByVal strStartDateUS As String, ByVal strEndDateUS As String, ByVal strStartDateLocal As String, ByVal strEndDateLocal As String, ByVal VatTax As Boolean, MiniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)

		Try

            'This report is different in that it actually excludes the tax from total sales.  So it puts it back may not be correct if a sale has an item
            'with a different tax that another.

            Dim strSql As String = String.Empty
			Dim strSqlText As String = vbCr

			Const NumTaxRates As Integer = 5
			' Index 0 is unused. Slots 1 to 5 hold the sum of the three rate numbers for each tax
			' id.
			Dim TaxIncludedInSales(NumTaxRates) As Double
			Dim TaxRate As Double

			Const NumUsers As Integer = 100000
			' Indexed directly by user id, so each row's UserId is its slot.
			Dim Total(NumUsers) As Double

            Dim IncludeTaxInTs As Boolean = Await MiscUtilities.GetBool("IncludeTaxInBarSalesReport", False)
            Dim BartenderPermissionId As Integer = CInt(Await MiscUtilities.GetNumeric("BartenderPermissionId", 0))

            Dim ExcludeBartenders As Boolean = Await MiscUtilities.GetBool("ExcludeBartendersFromBarSalesReport", False)

			' Example: rates of 0.05, 0.02 and 0 for tax id 2 give 0.07, so a 100.00 sum on that
			' tax id later becomes 107.00.
			For TaxId = 1 To NumTaxRates
				TaxIncludedInSales(TaxId) = 0
				For RateNum = 1 To 3
					TaxRate = Await _taxRates.getTaxRate(TaxId, RateNum)
					TaxIncludedInSales(TaxId) = TaxIncludedInSales(TaxId) + TaxRate
				Next
			Next

			If ManagerReport = False Then
				' Only non-manager reports print the date range at the top of the text.
				strSqlText = strSqlText & Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)
			End If

            If ManagerReport = False Then
                strSql =
                  "SELECT Users.UserId, Sum(TicketDetails.Price * CDbl(TicketDetails.Quantity)) AS SumOfPrice, TicketDetails.TaxRateId "
                strSql = strSql & "FROM (Users INNER JOIN Tickets ON Users.UserId = Tickets.UserId) "
                strSql = strSql & "INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "
                strSql = strSql & "WHERE ((TicketDetails.ItemTypeId=3 Or TicketDetails.ItemTypeId=9) "
                strSql = strSql & "And ((Tickets.Void)=0) And TicketDetails.ItemStatusId <> 3 "
                strSql = strSql & "And Tickets.TimeDateStamp >= @StartDate And Tickets.TimeDateStamp <= @EndDate) "
                strSql = strSql & "GROUP BY Users.UserId, TicketDetails.TaxRateId"
            Else
                strSql =
                  "SELECT Users.UserId, Sum(TicketDetails.Price * CDbl(TicketDetails.Quantity)) AS SumOfPrice, TicketDetails.TaxRateId "
                strSql = strSql & "FROM (Users INNER JOIN Tickets ON Users.UserId = Tickets.UserId) "
                strSql = strSql &
                         "INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId WHERE ((TicketDetails.ItemTypeId=3 Or TicketDetails.ItemTypeId=9) And "
                strSql = strSql & "((Tickets.Archived)=0) And ((Tickets.Void)=0)  And TicketDetails.ItemStatusId <> 3) GROUP BY Users.UserId, TicketDetails.TaxRateId"
            End If

			' The SQL is written with CDbl and rewritten here to a SQL Server cast, so Quantity
			' multiplies as money.
			strSql = strSql.Replace("CDbl(TicketDetails.Quantity)", "cast(TicketDetails.Quantity as money)")

			Using Cn As New SqlConnection(ConnectionString.ConnString())

				Cn.Open()

				Dim Cm As SqlCommand = New SqlCommand(strSql, Cn)

				' Only the non-manager query contains @StartDate and @EndDate, so only it gets
				' them bound.
				If ManagerReport = False Then
					Cm.Parameters.AddWithValue("@StartDate", UnquoteBarSalesDate(strStartDateUS))
					Cm.Parameters.AddWithValue("@EndDate", UnquoteBarSalesDate(strEndDateUS))
				End If

				Using Dr As SqlDataReader = Await Cm.ExecuteReaderAsync

					If Dr.HasRows Then

                        Do While (Await Dr.ReadAsync)


                            Dim ThisUserId As Integer = CInt(Dr("UserId"))
                            Dim ThisUserPrice As Double = CDbl(Dr("SumOfPrice"))

                            ' Tax is added back only when the setting is on and VatTax is false.
                            ' Otherwise the stored sum is used unchanged. A user gets one row per
                            ' tax rate, so the additions accumulate across rates.
                            If Not IncludeTaxInTs Or VatTax Then
                                Total(ThisUserId) += ThisUserPrice
                            Else
                                Total(ThisUserId) += (ThisUserPrice + (ThisUserPrice * TaxIncludedInSales(CInt(Dr("TaxRateId")))))
                            End If

                        Loop
                    End If
                    Dr.Close()
                End Using
                Cm.Dispose()

                Cn.Close()
                Cn.Dispose()
            End Using

			' Only user ids 1 to 10000 are printed, and only when their total is positive. Zero or
			' net negative totals give no line.
			For TheUserId = 1 To 10000

				' First we need to verify whether this user is a bartender
				If Total(TheUserId) > 0 Then
                    Dim ExcludeIt As Boolean = False
                    If ExcludeBartenders Then
                        ' The bartender test uses the user's current permission, not the one held
                        ' when the sales were made.
                        ExcludeIt = (Await _userAndPermissionsClasses.CurrentUserPermissionId(TheUserId)) = BartenderPermissionId
                    Else
                        ExcludeIt = False
                    End If


                    If Not ExcludeIt Then
                        ' The name is cut to 15 characters and followed by "(#id)", then expanded
                        ' against the currency amount.
                        Dim TheUserName As String = Await MiscUtilities.UserFullNameFirstLast(TheUserId)
                        strSqlText = strSqlText & vbCr &
                                     MiniReportFormat.ExpandLineRpt(
                                        "   " & Microsoft.VisualBasic.Strings.Left(TheUserName, 15) & " (#" & TheUserId.ToString() & ")",
                                        Microsoft.VisualBasic.Strings.FormatCurrency(Total(TheUserId)))
                    End If

                End If
			Next

			strSqlText = strSqlText & vbCr
			' The footer follows the same rule used when summing, so with VatTax true it reads tax
			' included even though nothing was added.
			If Not IncludeTaxInTs And Not VatTax Then
				strSqlText = strSqlText & vbCr & MiniReportFormat.CenterLineRpt(
					Await _translations.TranStr(eScreenID.mini, "TAX EXCLUDED/DISCOUNTS EXCLUDED"), 40)
			Else
				strSqlText = strSqlText & vbCr & MiniReportFormat.CenterLineRpt(
					Await _translations.TranStr(eScreenID.mini, "TAX INCLUDED/DISCOUNTS EXCLUDED"), 40)
			End If
			strSqlText = strSqlText & vbCr

            Return New MiniReportInfo() With {.Sql = strSql, .ReportText = strSqlText}

        Catch ex As Exception
			' Any failure is logged and Nothing is returned, so callers must check for Nothing.
			ErrorLog.WriteErrorLog(ex)
			Return Nothing
		End Try

	End Function

	''' <summary>
	''' Example: "'abc'" returns "abc" and "''" returns an empty string. Nothing, a value shorter
	''' than two characters, or one without a quote at both ends comes back unchanged.
	''' </summary>
	Private Shared Function UnquoteBarSalesDate(ByVal value As String) As String
		If value IsNot Nothing AndAlso value.Length >= 2 AndAlso value.StartsWith("'") AndAlso value.EndsWith("'") Then
			Return value.Substring(1, value.Length - 2)
		End If
		Return value
	End Function
End Class
