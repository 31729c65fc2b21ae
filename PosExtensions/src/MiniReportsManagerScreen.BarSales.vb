' Builds a per-employee sales text report from ticket lines that are neither archived nor void,
' optionally adding tax. The report first reads three settings and sums the tax rates for each tax
' position. One grouped SQL query then totals line price times quantity by user and tax rate. Each
' row is added into an array indexed by user id. Users with a positive total print in id order,
' optionally skipping those whose permission id matches the bartender setting. A footer states
' whether tax was included, and the SQL and text are returned together.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Partial Public Class MiniReportsManagerScreen

    Public Async Function BarSalesReport() As Task(Of MiniReportInfo)

        Dim sReportText As String = String.Empty

        Try

            ' Indexed by the ticket line's TaxRateId. Index 0 is never assigned, so it stays 0 and
            ' lines with TaxRateId 0 get no tax added.
            Dim SumEmployeeItemsSold(5) As Double
            Dim sqlStr As String

            '0) No Tax
            '1) Tax 1
            '2) Tax 2
            '3) Tax 3
            '4) Tax 4
            '5) Tax 5

            Dim sumEmployeeItemsSoldByUserByIndex(100000) As Double

            Dim ttlTransMode As Boolean = Await Utilities.MiscUtilities.GetBool("IncludeTaxInBarSalesReport", False)

            Dim bartenderPositionId As Integer = Await Utilities.MiscUtilities.GetNumeric("BartenderPermissionId", 0)
            Dim excludeBartenders As Boolean = Await Utilities.MiscUtilities.GetBool("ExcludeBartendersFromBarSalesReport", False)

            Dim taxPosition As Integer

            ' Each position's rate is the sum of getTaxRate over user ids 1 to 3. For example,
            ' rates 0.05, 0.02 and 0 give a combined 0.07.
            For taxPosition = 1 To 5
                SumEmployeeItemsSold(taxPosition) = 0
                For userId = 1 To 3
                    SumEmployeeItemsSold(taxPosition) = SumEmployeeItemsSold(taxPosition) + Await _taxRates.getTaxRate(taxPosition, userId)
                Next
            Next taxPosition

            sqlStr = "SELECT Users.UserId, Sum(TicketDetails.Price * CDbl(TicketDetails.Quantity)) AS SumOfPrice, TicketDetails.TaxRateId FROM (Users INNER JOIN Tickets ON Users.UserId = Tickets.UserId) "
            ' Only lines with ItemTypeId 3 or 9 and an ItemStatusId other than 3 are counted.
            sqlStr = sqlStr & "INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId WHERE ((TicketDetails.ItemTypeId=3 Or TicketDetails.ItemTypeId=9) And "
            sqlStr = sqlStr & "((Tickets.Archived)=0) And ((Tickets.Void)=0) " &
                                                                                 " And TicketDetails.ItemStatusId <> 3" &
                                                                                   ") GROUP BY Users.UserId, TicketDetails.TaxRateId"
            ' Rewrites the CDbl call into a SQL Server cast so Price times Quantity is computed as
            ' money.
            sqlStr = sqlStr.Replace("CDbl(TicketDetails.Quantity)", "cast(TicketDetails.Quantity as money)")

            Dim mReader As SqlDataReader
            Dim mCommand As SqlCommand
            Dim mConnection As SqlConnection

            mConnection = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            Using mConnection
                mConnection.Open()
                mCommand = New SqlCommand(sqlStr, mConnection)

                mReader = Await mCommand.ExecuteReaderAsync

                If mReader.HasRows Then
                    Do While Await mReader.ReadAsync()

                        ' When tax-included mode is off, or vatTax is set, the grouped price is
                        ' added unchanged.
                        If ttlTransMode = False Or vatTax = True Then
                            sumEmployeeItemsSoldByUserByIndex(mReader("UserId")) =
                                 sumEmployeeItemsSoldByUserByIndex(mReader("UserId")).ToString +
                                 mReader("SumOfPrice")
                        Else
                            ' Tax-included mode adds the price times one plus the combined rate.
                            ' SumOfPrice 20 with a rate of 0.07 adds 21.40.
                            sumEmployeeItemsSoldByUserByIndex(mReader("UserId")) =
                              sumEmployeeItemsSoldByUserByIndex(mReader("UserId")) +
                                mReader("SumOfPrice") + mReader("SumOfPrice") * SumEmployeeItemsSold(mReader("TaxRateId"))

                        End If
                    Loop
                End If
                mReader.Close()
                mCommand.Dispose()
                mConnection.Close()
                mConnection.Dispose()
            End Using

            ' Only users with a total above zero are printed, and the scan stops at id 10000.
            For userIncrement = 1 To 10000 'max userId right now
                If sumEmployeeItemsSoldByUserByIndex(userIncrement) > 0 Then
                    Dim boolUserTest As Boolean
                    If excludeBartenders Then
                        ' When exclusion is on, a user whose current permission id equals the
                        ' configured bartender id is left out of the report.
                        boolUserTest = Await _userAndPermissionsClasses.CurrentUserPermissionId(userIncrement) = bartenderPositionId
                    Else
                        boolUserTest = False
                    End If

                    If boolUserTest = False Then
                        sReportText = sReportText & vbCr & MiniReportFormat.ExpandLineRpt(
                            "   " & Await Utilities.MiscUtilities.UserFullNameFirstLast(userIncrement) &
                            " (#" & userIncrement.ToString & ")", _
                            Microsoft.VisualBasic.Strings.FormatCurrency(sumEmployeeItemsSoldByUserByIndex(userIncrement))) & vbCrLf
                    End If

                End If
            Next

            ' The footer follows the same flags as the accumulation branch: it says tax excluded
            ' only when both flags are off.
            If ttlTransMode = False And vatTax = False Then
                sReportText = sReportText & vbCr &
                              MiniReportFormat.CenterLineRpt(
                                  Await _translations.TranStr(eScreenID.Reports, "TAX EXCLUDED/DISCOUNTS EXCLUDED"), 40)
            Else
                sReportText = sReportText & vbCr &
                              MiniReportFormat.CenterLineRpt(
                                  Await _translations.TranStr(eScreenID.Reports, "TAX INCLUDED/DISCOUNTS EXCLUDED"), 40)
            End If

            sReportText &= vbCrLf & vbCrLf

            Return New MiniReportInfo With {.Sql = sqlStr, .ReportText = sReportText}

        Catch ex As Exception
            ' Any failure is logged and Nothing is returned, so callers must check for Nothing
            ' before using the result.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing

        End Try

    End Function

End Class
