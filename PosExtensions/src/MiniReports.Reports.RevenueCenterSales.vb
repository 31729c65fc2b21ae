' Totals item sales per revenue center and then for items with no center, and prints each sum with
' a grand total. OrderEntry.GetRevenueCenters supplies the centers, and RevenueCentersFix runs
' once before any sum query. Each center then gets its own connection and query, whose
' price-times-quantity rows are added up in code. vConn, vCmd and reader are reused for every
' query, so the Finally block releases whichever set was opened last.
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports SettingsHelpers.ConnectionString


Partial Public Class MiniReports

#Disable Warning BC42105, BC42322
    Public Shared Async Function SalesByRevenueCenter(
                                    managerReport As Boolean,
                                    strStartDateUS As String,
                                    strEndDateUS As String,
                                    strStartDateLocal As String,
                                    strEndDateLocal As String,
                                    vatTax As Boolean,
                                    miniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)

        ' These are declared outside Try so that Finally can still reach them after an exception.
        Dim vConn As SqlConnection = Nothing
        Dim vCmd As SqlCommand = Nothing
        Dim reader As SqlDataReader = Nothing

        Try

            Dim hasAnyOrders As Boolean = False
            Dim listOfRevCenters As List(Of RevenueCenter) = New List(Of RevenueCenter)(Await OrderEntry.GetRevenueCenters(""))
            Dim revCenterSQLWhere As String = String.Empty
            Dim sumOfPrice As Double = 0
            Dim grandTotal As Double = 0
            Dim reportText As String = "" & vbCr

            ' With no revenue centers, the heading and per-center lines are skipped, and only the
            ' unassigned sum and grand total can appear.
            If listOfRevCenters.Count > 0 Then
                reportText &= vbCr & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.Reports, "SUBTOTAL BY REVENUE CENTER"), 40) & vbCr
                ' This is given the US date strings even for a manager report, and it completes
                ' before any sum is read.
                Await _revenueCenterHelpers.RevenueCentersFix(True, strStartDateUS, strEndDateUS)

                For Each r As RevenueCenter In listOfRevCenters

                    revCenterSQLWhere = "Select (TicketDetails.Price * TicketDetails.Quantity) AS SumOfPrice From Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "

                    ' Only lines with a positive price on non-voided tickets whose ItemStatusId is
                    ' not 3 are counted, one row per ticket line.
                    revCenterSQLWhere &= "Where (TicketDetails.Price>0) And (Tickets.Archived = 0) AND (Tickets.Void = 0) AND (TicketDetails.ItemStatusId <> 3) And (RevenueCenterId = " & r.RevenueCenterId.ToString & ")"

                    If Not managerReport Then
                        ' The manager report keeps the Archived = 0 filter; otherwise that exact
                        ' fragment is swapped for the date range, so rewording it above would
                        ' leave the date filter out.
                        revCenterSQLWhere = revCenterSQLWhere.Replace("(Tickets.Archived = 0)", "(Tickets.TimeDateStamp >= " & strStartDateUS & " And Tickets.TimeDateStamp <= " & strEndDateUS & ") ")
                    End If

                    sumOfPrice = 0

                    vConn = New SqlConnection(ConnString(False))
                    vConn.Open()
                    vCmd = New SqlCommand(revCenterSQLWhere, vConn)

                    reader = Await vCmd.ExecuteReaderAsync()

                    ' A center with no matching rows prints no line at all.
                    If reader.HasRows Then
                        hasAnyOrders = True
                        While Await reader.ReadAsync()
                            sumOfPrice += Convert.ToDouble(reader("SumOfPrice"))
                        End While

                        grandTotal += sumOfPrice

                        reportText = $"{reportText}{MiniReportFormat.ExpandLineRpt($"   {r.RevenueCenter1}", Microsoft.VisualBasic.Strings.FormatCurrency(sumOfPrice))}" & vbCr
                    End If

                    ' These are closed before the next iteration overwrites the shared references.
                    vCmd.Dispose()
                    reader.Close()
                    vConn.Close()
                    vConn.Dispose()
                Next
            End If

            revCenterSQLWhere = "Select (TicketDetails.Price * TicketDetails.Quantity) AS SumOfPrice "
            revCenterSQLWhere = revCenterSQLWhere & "From Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "
            ' RevenueCenterId <= 0 gathers the items that have no center, and this query is the
            ' only SQL returned in the result.
            revCenterSQLWhere = revCenterSQLWhere & "Where (TicketDetails.Price>0) And (Tickets.Archived = 0) AND (Tickets.Void = 0) AND (TicketDetails.ItemStatusId <> 3) And (RevenueCenterId <= 0)"

            If Not managerReport Then
                revCenterSQLWhere = revCenterSQLWhere.Replace("(Tickets.Archived = 0)", "(Tickets.TimeDateStamp >= " & strStartDateUS & " And Tickets.TimeDateStamp <= " & strEndDateUS & ") ")
            End If

            sumOfPrice = 0

            vConn = New SqlConnection(ConnString(False))
            vConn.Open()
            vCmd = New SqlCommand(revCenterSQLWhere, vConn)

            reader = Await vCmd.ExecuteReaderAsync()

            If reader.HasRows Then
                hasAnyOrders = True
                While Await reader.ReadAsync()
                    sumOfPrice += Convert.ToDouble(reader("SumOfPrice"))
                End While

                grandTotal += sumOfPrice

                ' The unassigned line appears only for a positive sum, but its rows still set
                ' hasAnyOrders.
                If sumOfPrice > 0 Then
                    reportText = $"{reportText}{MiniReportFormat.ExpandLineRpt($"   {Await _translations.TranStr(eScreenID.Reports, "UNASSIGNED")}", Microsoft.VisualBasic.Strings.FormatCurrency(sumOfPrice))}" & vbCr
                End If
            End If

            vCmd.Dispose()
            reader.Close()
            vConn.Close()
            vConn.Dispose()

            If hasAnyOrders Then
                ' The separator and grand total sit on the right with an empty label; for example,
                ' centers summing 40.00 and 10.00 plus 5.00 unassigned print 55.00.
                reportText &= $"{MiniReportFormat.ExpandLineRpt(String.Empty, "==========")}" & vbCr
                reportText &= MiniReportFormat.ExpandLineRpt(String.Empty, Microsoft.VisualBasic.Strings.FormatCurrency(grandTotal))
                reportText &= vbCr
            Else
                ' With no orders anywhere, the whole text, heading included, is replaced by one
                ' carriage return.
                reportText = vbCr
            End If

            Return New MiniReportInfo With {.Sql = revCenterSQLWhere, .ReportText = reportText}

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing

        Finally
            ' On success these were already closed and disposed above; after an exception they
            ' release the objects of the query that was running.
            reader?.Close()
            vCmd?.Dispose()
            vConn?.Dispose()
        End Try

    End Function

#Enable Warning BC42105, BC42322

End Class
