' Builds two plain-text mini reports from ticket data. One lists item sales, excluding lines with
' item status 3. The other lists only lines with item status 4. Each report reads the item type
' ids on one connection and, for each id, runs a grouped per-item query on a second connection
' while the outer reader stays open. Each type that has rows gets a translated centered heading,
' one line per item name and a subtotal, and a report total follows only when the grand total is
' positive. Non-manager reports filter on a parameterized date range and start with the printed
' local range, while manager reports instead take only tickets that are not archived.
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
    ''' in as a bare parameter value. Nothing becomes DBNull.
    ''' </summary>
    Private Shared Function DateParameterValue(value As String) As Object
        ' A missing date is sent as DBNull, so the database gets SQL NULL rather than an empty
        ' string.
        If value Is Nothing Then Return DBNull.Value
        Dim s As String = value.Trim()
        ' Only a value wrapped in quotes on both ends is unwrapped, and doubled inner quotes are
        ' collapsed, so 'a''b' becomes a'b. A lone quote character has length 1 and is returned
        ' unchanged.
        If s.Length >= 2 AndAlso s.StartsWith("'") AndAlso s.EndsWith("'") Then
            s = s.Substring(1, s.Length - 2).Replace("''", "'")
        End If
        Return s
    End Function

    ''' <summary>
    ''' Maps the fixed ids 1 through 17 to upper-case labels used as section headings; any other id,
    ''' including 0 or a negative, yields "ITEM TYPE ERROR", which is also what the Catch returns
    ''' after logging.
    ''' </summary>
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
                Case Else
                    Return "ITEM TYPE ERROR"
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "ITEM TYPE ERROR"
        End Try
    End Function

    ''' <summary>
    ''' Returns the report text and the last SQL built, or Nothing once any exception has been
    ''' logged.
    ''' </summary>
    Public Shared Async Function ItemSalesReport(managerReport As Boolean, strStartDateUS As String, strEndDateUS As String, strStartDateLocal As String, strEndDateLocal As String, vatTax As Boolean, miniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)
        Try
            Dim oCmdItemTypes As SqlCommand
            Dim oCmd As New SqlCommand
            Dim oRdrItemTypes As SqlDataReader
            Dim oRdr As SqlDataReader
            ' Every report line is joined with a carriage return, so the text starts with one.
            Dim ReportHeaderText As String = vbCr
            Dim sSql As String
            Dim dSubTotal As Double = 0
            Dim dGrandTotal As Double = 0
            Dim IR As Integer

            sSql = "Select ItemTypeId From ItemTypes Order By ItemTypeId Asc"
            ' Two connections are needed because the item type reader stays open while each
            ' per-type query runs, and a connection without multiple active result sets allows
            ' only one open reader.
            Using ConnItemTypes As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString)
                ConnItemTypes.Open()
                Using Conn As New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString)
                    Conn.Open()
                    oCmdItemTypes = New SqlCommand(sSql, ConnItemTypes)
                    oRdrItemTypes = Await oCmdItemTypes.ExecuteReaderAsync
                    Using oRdrItemTypes
                        ' Only date-bound reports print the local date range under the header.
                        If Not managerReport Then
                            ReportHeaderText &= Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)
                        End If 'managerRpt()
                        If oRdrItemTypes.HasRows Then
                            Do While Await oRdrItemTypes.ReadAsync
                                If Not managerReport Then
                                    sSql = "SELECT TicketDetails.ItemName, Sum([Quantity]) AS CountOfItemName, " &
                                    "Sum(TicketDetails.Price * Cast(TicketDetails.Quantity as float)) AS SumOfPrice FROM Tickets INNER JOIN (ItemTypes INNER JOIN " &
                                    "TicketDetails ON ItemTypes.ItemTypeId = TicketDetails.ItemTypeId) ON Tickets.TicketId = TicketDetails.TicketId Where "
                                    ' The US-format dates go in as parameters, bounding
                                    ' TimeDateStamp inclusively at both ends.
                                    sSql = sSql & " (Tickets.TimeDateStamp >= @StartDate And Tickets.TimeDateStamp <= @EndDate) And "
                                    ' Keeps rows from non-void tickets with a positive price and a
                                    ' status other than 3, for the current item type id read from
                                    ' the outer reader.
                                    sSql = sSql & "(((Tickets.Void) " &
                                    "= 0) And ((TicketDetails.Price) > 0) And (TicketDetails.ItemStatusId <> 3) And ((TicketDetails.ItemTypeId) = " & Convert.ToString(oRdrItemTypes("ItemTypeId"))
                                    sSql = sSql & ")) GROUP BY TicketDetails.ItemName Order By TicketDetails.ItemName"
                                Else

                                    ' Manager variant: no date bounds, only tickets with Archived
                                    ' = 0, with the same item filters.
                                    sSql = "SELECT TicketDetails.ItemName, Sum([Quantity]) AS CountOfItemName, Sum(TicketDetails.Price * Cast(TicketDetails.Quantity as Float)) AS SumOfPrice FROM Tickets INNER JOIN (ItemTypes INNER JOIN " &
                                            "TicketDetails ON ItemTypes.ItemTypeId = TicketDetails.ItemTypeId) ON Tickets.TicketId = TicketDetails.TicketId Where (((Tickets.Archived) = 0) And ((Tickets.Void) " &
                                            "= 0) And ((TicketDetails.Price) > 0) And (TicketDetails.ItemStatusId <> 3) And ((TicketDetails.ItemTypeId) = " & Convert.ToString(oRdrItemTypes("ItemTypeId")) & ")) GROUP BY TicketDetails.ItemName Order By TicketDetails.ItemName"
                                End If

                                sSql = sSql.Replace("cDbl(TicketDetails.Quantity)", "cast(TicketDetails.Quantity as money)")
                                oCmd = New SqlCommand(sSql, Conn)
                                If Not managerReport Then
                                    ' DateParameterValue strips SQL quoting, so a caller may pass
                                    ' either a quoted or a bare date string.
                                    oCmd.Parameters.AddWithValue("@StartDate", DateParameterValue(strStartDateUS))
                                    oCmd.Parameters.AddWithValue("@EndDate", DateParameterValue(strEndDateUS))
                                End If
                                oRdr = Await oCmd.ExecuteReaderAsync
                                Using oRdr
                                    If oRdr.HasRows Then
                                        ' Counters reset for each item type, so the heading prints
                                        ' once per section and the subtotal covers only that type.
                                        IR = 0
                                        dSubTotal = 0

                                        Do While oRdr.Read 'HEADER LOOP
                                            IR += 1
                                            dSubTotal += Convert.ToDouble(oRdr("SumOfPrice"))
                                            ' The heading is written only when the first row
                                            ' arrives, so item types with no matching rows leave
                                            ' no trace in the report.
                                            If IR = 1 Then
                                                ReportHeaderText &= vbCr & MiniReportFormat.CenterLineRpt(" " & Await _translations.TranStr(eScreenID.Reports, UCase(ItemTypeToString(Convert.ToInt32(oRdrItemTypes("ItemTypeId"))))), 40)
                                            End If

                                            ' The name is left-trimmed, stripped of asterisks and
                                            ' cut to 14 characters, then the summed quantity is
                                            ' shown with two decimals; for example "  **Fries"
                                            ' with quantity 3 prints as " Fries (3.00)" with the
                                            ' currency amount on the right.
                                            ReportHeaderText &= vbCr & MiniReportFormat.ExpandLineRpt(" " & Left(Replace(LTrim(Convert.ToString(oRdr("ItemName"))), "*", String.Empty), 14) & " (" & FormatNumber(oRdr("CountOfItemName"), 2) & ")", FormatCurrency(oRdr("SumOfPrice")))
                                        Loop
                                        ' The grand total is built from the per-type subtotals,
                                        ' not from a separate query.
                                        dGrandTotal += dSubTotal
                                        ReportHeaderText &= vbCr & MiniReportFormat.ExpandLineRpt(" ", "__________")
                                        ReportHeaderText &= vbCr & MiniReportFormat.ExpandLineRpt(" ", FormatCurrency(dSubTotal))

                                    End If

                                    oRdr.Close()
                                End Using
                            Loop
                        End If 'oRdrItemTypes.HasRows

                        oRdrItemTypes.Close()
                    End Using
                    oCmdItemTypes.Dispose()
                    oCmd.Dispose()
                    Conn.Close()
                    Conn.Dispose()
                End Using
                ConnItemTypes.Close()
                ConnItemTypes.Dispose()
            End Using

            ' With no listed items the grand total stays 0, so no dashed line or total is written
            ' and the report holds only the header text.
            If dGrandTotal > 0 Then
                ReportHeaderText &= vbCr & MiniReportFormat.DashedLineRpt()
                ReportHeaderText &= vbCr & MiniReportFormat.ExpandLineRpt("     " & Await _translations.TranStr(eScreenID.Reports, "REPORT TOTAL"), FormatCurrency(dGrandTotal)) & vbCr
            End If
            ' Sql holds the query for the last item type read, or the item type list query if no
            ' types were read.
            Dim cAns As New MiniReportInfo With {.Sql = sSql,
                .ReportText = ReportHeaderText}

            Return cAns
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Same flow as ItemSalesReport, but it keeps only detail lines with status 4, translates under
    ''' screen None, and ends each item line with its own line break.
    ''' </summary>
    Public Shared Async Function CompsByItemType(ManagerReport As Boolean, strStartDateUS As String, strEndDateUS As String, strStartDateLocal As String, strEndDateLocal As String, VatTax As Boolean, MiniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)
        Try
            Dim iTotalItems As Integer
            Dim dTotalAmount As Double = 0
            Dim mcurTotalAmount As Double = 0
            Dim strReportText As String = vbCr
            Dim myConnection As SqlConnection
            Dim myReader As SqlDataReader
            Dim cmdJustFood As New SqlCommand()

            Dim strSQL As String = "Select ItemTypeId From ItemTypes Order By ItemTypeId Asc"

            ' Both connections use the ConnString(False) overload, unlike ItemSalesReport.
            Using cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                cn.Open()

                myConnection = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                Using myConnection
                    myConnection.Open()

                    'Collect all ItemTypeIds
                    Dim cmd As New SqlCommand(strSQL, cn)

                    ' The item type reader stays open for the whole loop and is closed explicitly
                    ' after it.
                    myReader = Await cmd.ExecuteReaderAsync()

                    ' Manager reports get no date range line; the empty branch leaves the text as
                    ' a single carriage return.
                    If ManagerReport Then

                    Else
                        strReportText += Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)
                    End If

                    If myReader.HasRows Then
                        Do While Await myReader.ReadAsync()

                            If Not ManagerReport Then
                                ' Date-bound variant, with the same void and price filters as the
                                ' sales report but restricted to ItemStatusId = 4.
                                strSQL = "SELECT TicketDetails.ItemName, Sum([Quantity]) AS CountOfItemName, Sum(TicketDetails.Price * Cast(TicketDetails.Quantity As Float)) AS SumOfPrice" _
                                & " FROM Tickets INNER JOIN (ItemTypes INNER JOIN " _
                                & "TicketDetails ON ItemTypes.ItemTypeId = TicketDetails.ItemTypeId) ON Tickets.TicketId = TicketDetails.TicketId Where " _
                                & " (Tickets.TimeDateStamp >= @StartDate And Tickets.TimeDateStamp <= @EndDate) And " _
                                & "(((Tickets.Void) " _
                                & "= 0) And ((TicketDetails.Price) > 0) And (TicketDetails.ItemStatusId = 4) And ((TicketDetails.ItemTypeId) = " & Convert.ToString(myReader("ItemTypeId")) & ")) GROUP BY TicketDetails.ItemName Order By TicketDetails.ItemName"
                            Else
                                ' Manager variant, with the same status 4 filter but no date
                                ' bounds, only tickets with Archived = 0.
                                strSQL = "SELECT TicketDetails.ItemName, Sum([Quantity]) AS CountOfItemName, Sum(TicketDetails.Price * Cast(TicketDetails.Quantity As Float)) AS SumOfPrice" _
                                & " FROM Tickets INNER JOIN (ItemTypes INNER JOIN " _
                                & "TicketDetails ON ItemTypes.ItemTypeId = TicketDetails.ItemTypeId) ON Tickets.TicketId = TicketDetails.TicketId Where (((Tickets.Archived) = 0) And ((Tickets.Void) " _
                                & "= 0) And ((TicketDetails.Price) > 0) And (TicketDetails.ItemStatusId = 4) And ((TicketDetails.ItemTypeId) = " & Convert.ToString(myReader("ItemTypeId")) & ")) GROUP BY TicketDetails.ItemName Order By TicketDetails.ItemName"
                            End If

                            strSQL = strSQL.Replace("cDbl(TicketDetails.Quantity)", "cast(TicketDetails.Quantity as money)")

                            ' Each item type gets a new command on the second connection, which
                            ' carries the date parameters when they apply.
                            cmdJustFood = New SqlCommand(strSQL, myConnection)
                            If Not ManagerReport Then
                                cmdJustFood.Parameters.AddWithValue("@StartDate", DateParameterValue(strStartDateUS))
                                cmdJustFood.Parameters.AddWithValue("@EndDate", DateParameterValue(strEndDateUS))
                            End If
                            ' This reader must be closed before the next outer read starts the
                            ' next query on the same connection; the Close after the row loop does
                            ' that.
                            Dim DataReaderJustFood As SqlDataReader = Await cmdJustFood.ExecuteReaderAsync()
                            If DataReaderJustFood.HasRows Then

                                iTotalItems = 0
                                dTotalAmount = 0

                                Do While DataReaderJustFood.Read
                                    iTotalItems = iTotalItems + 1
                                    dTotalAmount = dTotalAmount + Convert.ToDouble(DataReaderJustFood("SumOfPrice"))

                                    If iTotalItems = 1 Then
                                        ' The heading carries a line break on both sides, so a
                                        ' blank line separates it from the preceding section.
                                        strReportText += vbCr & MiniReportFormat.CenterLineRpt(" " & Await _translations.TranStr(Enums.eScreenID.None, UCase(ItemTypeToString(Convert.ToInt32(myReader("ItemTypeId"))))), 40) & vbCr
                                    End If

                                    strReportText += vbCr & MiniReportFormat.ExpandLineRpt(" " & Strings.Left(Strings.Replace(Strings.LTrim(Convert.ToString(DataReaderJustFood("ItemName"))), "*", ""), 14) & " (" & FormatNumber(DataReaderJustFood("CountOfItemName"), 2) & ")", FormatCurrency(DataReaderJustFood("SumOfPrice"))) & vbCr
                                Loop

                                mcurTotalAmount += dTotalAmount
                                ' No leading break is added here, because every item line already
                                ' ends with one.
                                strReportText += MiniReportFormat.ExpandLineRpt(" ", "__________") & vbCr
                                strReportText += MiniReportFormat.ExpandLineRpt(" ", FormatCurrency(dTotalAmount)) & vbCr

                            End If

                            DataReaderJustFood.Close()
                        Loop
                    End If

                    myReader.Close()
                    cmd.Dispose()
                    cmdJustFood.Dispose()
                    myConnection.Close()
                    myConnection.Dispose()
                    cn.Close()
                    cn.Dispose()
                End Using
            End Using

            ' The footer appears only when the summed status 4 amounts are positive.
            If mcurTotalAmount > 0 Then
                strReportText = strReportText & vbCr & MiniReportFormat.DashedLineRpt() & vbCr
                strReportText = strReportText & MiniReportFormat.ExpandLineRpt("     " & Await _translations.TranStr(Enums.eScreenID.None, "REPORT TOTAL"), FormatCurrency(mcurTotalAmount)) & vbCr
            End If
            ' Two trailing breaks are always appended, even when no section was written.
            strReportText = strReportText & vbCr & vbCr

            ' As in the sales report, Sql reflects only the last query built in the loop.
            Return New MiniReportInfo With {.Sql = strSQL, .ReportText = strReportText}
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
