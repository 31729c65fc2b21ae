Imports System.Data.SqlClient
Imports System.Net.Mail

Imports LormeTia.Enums
Imports LormeTia
Imports SettingsHelpers
Imports System.Threading.Tasks
Imports System.Text.Json
Imports Microsoft.VisualBasic

Partial Public Class MiniReports

    ''' <summary>
    ''' Strips surrounding whitespace and single quotes so a date already quoted for SQL text goes
    ''' in as a bare parameter value. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function DateParameterValue(dateText As String) As String
        If dateText Is Nothing Then
            Return String.Empty
        End If
        Return dateText.Trim().Trim("'"c)
    End Function

    Public Shared Function ItemTypeToString(ItemType As Integer) As String
        Try
            Select Case ItemType
                Case 1
                    Return "REGULAR MENU ITEM"
                Case 2
                    Return "PIZZA MENU ITEM"
                Case 3
                    Return "BAR MENU ITEM"
                Case 4
                    Return "RETAIL (SCANNED) ITEM"
                Case 5
                    Return "MISC ITEM"
                Case 6
                    Return "SURCHARGE"
                Case 7
                    Return "GIFT CARD"
                Case 8
                    Return "REGULAR MENU MODIFIER"
                Case 9
                    Return "BAR MENU MODIFIER"
                Case 10
                    Return "PIZZA SIZE"
                Case 11
                    Return "PIZZA STYLE"
                Case 12
                    Return "PIZZA TOPPING"
                Case 13
                    Return "PIZZA PREP ITEM"
                Case 14
                    Return "DELIVERY CHARGE"
                Case 15
                    Return "CARRY OUT CHARGE"
                Case 16
                    Return "ITEM INSTRUCTION"
                Case 17
                    Return "CUSTOMER ACCOUNT PAYMENT"
                ' Any id outside 1–17 gets this marker text instead of a name.
                Case Else
                    Return "ITEM TYPE ERROR"
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "ITEM TYPE ERROR"
        End Try
    End Function

    Public Shared Async Function ItemSalesReport(managerReport As Boolean, strStartDateUS As String, strEndDateUS As String, strStartDateLocal As String, strEndDateLocal As String, vatTax As Boolean, miniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)
        Try
            Dim oCmdItemTypes As SqlCommand
            Dim oCmd As New SqlCommand
            Dim oRdrItemTypes As SqlDataReader
            Dim oRdr As SqlDataReader
            ' Report lines are separated by vbCr, starting with a leading one.
            Dim ReportHeaderText As String = vbCr
            Dim sSql As String
            Dim dSubTotal As Double = 0
            Dim dGrandTotal As Double = 0
            Dim IR As Integer

            sSql = "Select ItemTypeId From ItemTypes Order By ItemTypeId Asc"
            ' The item-type reader stays open while each per-type query runs, so those queries use
            ' this second connection rather than sharing one.
            Dim ConnItemTypes As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString)
            ConnItemTypes.Open()
            Dim Conn As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString)
            Conn.Open()
            oCmdItemTypes = New SqlCommand(sSql, ConnItemTypes)
            oRdrItemTypes = Await oCmdItemTypes.ExecuteReaderAsync
            If Not managerReport Then
                ReportHeaderText &= Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)
            End If 'managerRpt()
            If oRdrItemTypes.HasRows Then
                Do While Await oRdrItemTypes.ReadAsync
                    If Not managerReport Then
                        sSql = "SELECT TicketDetails.ItemName, Sum([Quantity]) AS CountOfItemName, " &
                        "Sum(TicketDetails.Price * Cast(TicketDetails.Quantity as float)) AS SumOfPrice FROM Tickets INNER JOIN (ItemTypes INNER JOIN " &
                        "TicketDetails ON ItemTypes.ItemTypeId = TicketDetails.ItemTypeId) ON Tickets.TicketId = TicketDetails.TicketId Where "
                        ' Both ends of the range are inclusive.
                        sSql = sSql & " (Tickets.TimeDateStamp >= @StartDate And Tickets.TimeDateStamp <= @EndDate) And "
                        ' Void tickets and status 3 lines are left out. Lines priced at zero or
                        ' less are also left out, so free items never show.
                        sSql = sSql & "(((Tickets.Void) " &
                        "= 0) And ((TicketDetails.Price) > 0) And (TicketDetails.ItemStatusId <> 3) And ((TicketDetails.ItemTypeId) = " & Convert.ToString(oRdrItemTypes("ItemTypeId"))
                        sSql = sSql & ")) GROUP BY TicketDetails.ItemName Order By TicketDetails.ItemName"
                    Else

                        ' Without a date range, the manager report covers every unarchived ticket
                        ' instead.
                        sSql = "SELECT TicketDetails.ItemName, Sum([Quantity]) AS CountOfItemName, Sum(TicketDetails.Price * Cast(TicketDetails.Quantity as Float)) AS SumOfPrice FROM Tickets INNER JOIN (ItemTypes INNER JOIN " &
                                "TicketDetails ON ItemTypes.ItemTypeId = TicketDetails.ItemTypeId) ON Tickets.TicketId = TicketDetails.TicketId Where (((Tickets.Archived) = 0) And ((Tickets.Void) " &
                                "= 0) And ((TicketDetails.Price) > 0) And (TicketDetails.ItemStatusId <> 3) And ((TicketDetails.ItemTypeId) = " & Convert.ToString(oRdrItemTypes("ItemTypeId")) & ")) GROUP BY TicketDetails.ItemName Order By TicketDetails.ItemName"
                    End If

                    sSql = sSql.Replace("cDbl(TicketDetails.Quantity)", "cast(TicketDetails.Quantity as money)")
                    oCmd = New SqlCommand(sSql, Conn)
                    If Not managerReport Then
                        oCmd.Parameters.AddWithValue("@StartDate", DateParameterValue(strStartDateUS))
                        oCmd.Parameters.AddWithValue("@EndDate", DateParameterValue(strEndDateUS))
                    End If
                    oRdr = Await oCmd.ExecuteReaderAsync
                    ' A type with no matching rows gets no heading, lines or subtotal.
                    If oRdr.HasRows Then
                        IR = 0
                        dSubTotal = 0

                        Do While oRdr.Read 'HEADER LOOP
                            IR += 1
                            dSubTotal += Convert.ToDouble(oRdr("SumOfPrice"))
                            ' The translated category heading goes in only once, before that
                            ' type's first item.
                            If IR = 1 Then
                                ReportHeaderText &= vbCr & MiniReportFormat.CenterLineRpt(" " & Await _translations.TranStr(eScreenID.Reports, UCase(ItemTypeToString(Convert.ToInt32(oRdrItemTypes("ItemTypeId"))))), 40)
                            End If

                            ' The name is left-trimmed, stripped of asterisks and cut to 14
                            ' characters. For example, "  *Large Pepperoni Pizza" prints as "Large
                            ' Pepperon". The count shows two decimals.
                            ReportHeaderText &= vbCr & MiniReportFormat.ExpandLineRpt(" " & Left(Replace(LTrim(Convert.ToString(oRdr("ItemName"))), "*", String.Empty), 14) & " (" & FormatNumber(oRdr("CountOfItemName"), 2).ToString & ")", FormatCurrency(oRdr("SumOfPrice")))
                        Loop
                        ' The subtotal is reset for each type, so the grand total is the sum of
                        ' the per-type subtotals.
                        dGrandTotal += dSubTotal
                        ReportHeaderText &= vbCr & MiniReportFormat.ExpandLineRpt(" ", "__________")
                        ReportHeaderText &= vbCr & MiniReportFormat.ExpandLineRpt(" ", FormatCurrency(dSubTotal))

                    End If

                    oRdr.Close()
                Loop
            End If 'oRdrItemTypes.HasRows

            oRdrItemTypes.Close()
            oCmdItemTypes.Dispose()
            oCmd.Dispose()
            Conn.Close()
            Conn.Dispose()
            ConnItemTypes.Close()
            ConnItemTypes.Dispose()

            ' Only positive-priced rows are summed, so a zero total means nothing was printed and
            ' the total block is skipped.
            If dGrandTotal > 0 Then
                ReportHeaderText &= vbCr & MiniReportFormat.DashedLineRpt()
                ReportHeaderText &= vbCr & MiniReportFormat.ExpandLineRpt("     " & Await _translations.TranStr(eScreenID.Reports, "REPORT TOTAL"), FormatCurrency(dGrandTotal)) & vbCr
            End If
            ' Sql holds the last per-type query that ran, or the item-type query when there are no
            ' types.
            Dim cAns As New MiniReportInfo With {.Sql = sSql,
                .ReportText = ReportHeaderText}

            Return cAns
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On any error, the error is logged and callers receive Nothing instead of a report.
            Return Nothing
        End Try
    End Function

End Class
