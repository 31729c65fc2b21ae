Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports LormeTia

Partial Public Class MiniReports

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

            ' The type list stays open on this connection while each per-type query runs, so the
            ' per-type queries need their own connection; SqlClient allows one open reader per
            ' connection unless MARS is enabled.
            Dim cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            cn.Open()

            myConnection = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            myConnection.Open()

            'Collect all ItemTypeIds
            Dim cmd As New SqlCommand(strSQL, cn)

            myReader = Await cmd.ExecuteReaderAsync()

            If ManagerReport Then

            Else
                strReportText += Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)
            End If

            If myReader.HasRows Then
                Do While Await myReader.ReadAsync()

                    ' The date-range query filters on ticket timestamp; the manager query instead
                    ' takes every unarchived ticket and has no date placeholders.
                    If Not ManagerReport Then
                        strSQL = "SELECT TicketDetails.ItemName, Sum([Quantity]) AS CountOfItemName, Sum(TicketDetails.Price * Cast(TicketDetails.Quantity As Float)) AS SumOfPrice" _
                        & " FROM Tickets INNER JOIN (ItemTypes INNER JOIN " _
                        & "TicketDetails ON ItemTypes.ItemTypeId = TicketDetails.ItemTypeId) ON Tickets.TicketId = TicketDetails.TicketId Where " _
                        & " (Tickets.TimeDateStamp >= @StartDate And Tickets.TimeDateStamp <= @EndDate) And " _
                        & "(((Tickets.Void) " _
                        & "= 0) And ((TicketDetails.Price) > 0) And (TicketDetails.ItemStatusId = 4) And ((TicketDetails.ItemTypeId) = " & Convert.ToString(myReader("ItemTypeId")) & ")) GROUP BY TicketDetails.ItemName Order By TicketDetails.ItemName"
                    Else
                        strSQL = "SELECT TicketDetails.ItemName, Sum([Quantity]) AS CountOfItemName, Sum(TicketDetails.Price * Cast(TicketDetails.Quantity As Float)) AS SumOfPrice" _
                        & " FROM Tickets INNER JOIN (ItemTypes INNER JOIN " _
                        & "TicketDetails ON ItemTypes.ItemTypeId = TicketDetails.ItemTypeId) ON Tickets.TicketId = TicketDetails.TicketId Where (((Tickets.Archived) = 0) And ((Tickets.Void) " _
                        & "= 0) And ((TicketDetails.Price) > 0) And (TicketDetails.ItemStatusId = 4) And ((TicketDetails.ItemTypeId) = " & Convert.ToString(myReader("ItemTypeId")) & ")) GROUP BY TicketDetails.ItemName Order By TicketDetails.ItemName"
                    End If

                    strSQL = strSQL.Replace("cDbl(TicketDetails.Quantity)", "cast(TicketDetails.Quantity as money)")

                    cmdJustFood = New SqlCommand(strSQL, myConnection)
                    ' Parameters are added only here because only the date-range query has
                    ' @StartDate and @EndDate.
                    If Not ManagerReport Then
                        cmdJustFood.Parameters.AddWithValue("@StartDate", DateParameterValue(strStartDateUS))
                        cmdJustFood.Parameters.AddWithValue("@EndDate", DateParameterValue(strEndDateUS))
                    End If
                    Dim DataReaderJustFood As SqlDataReader = Await cmdJustFood.ExecuteReaderAsync()
                    If DataReaderJustFood.HasRows Then

                        ' Resets the subtotal per item type; mcurTotalAmount carries the grand
                        ' total.
                        iTotalItems = 0
                        dTotalAmount = 0

                        Do While DataReaderJustFood.Read
                            ' Counts grouped item-name rows, not quantity; it only serves to
                            ' detect the first row.
                            iTotalItems = iTotalItems + 1
                            dTotalAmount = dTotalAmount + Convert.ToDouble(DataReaderJustFood("SumOfPrice"))

                            ' The heading is written only when a type has at least one row, so
                            ' types with no matching items leave no trace in the report.
                            If iTotalItems = 1 Then
                                strReportText += vbCr & MiniReportFormat.CenterLineRpt(" " & Await _translations.TranStr(Enums.eScreenID.None, UCase(ItemTypeToString(Convert.ToInt32(myReader("ItemTypeId"))))), 40) & vbCr
                            End If

                            ' The name is left-trimmed, stripped of asterisks and cut to 14
                            ' characters, e.g. "  *Burger Deluxe Large" with quantity 3 prints as
                            ' "Burger Deluxe  (3.00)".
                            strReportText += vbCr & MiniReportFormat.ExpandLineRpt(" " & Strings.Left(Strings.Replace(Strings.LTrim(Convert.ToString(DataReaderJustFood("ItemName"))), "*", ""), 14) & " (" & FormatNumber(DataReaderJustFood("CountOfItemName"), 2).ToString & ")", FormatCurrency(DataReaderJustFood("SumOfPrice"))) & vbCr
                        Loop

                        mcurTotalAmount += dTotalAmount
                        strReportText += MiniReportFormat.ExpandLineRpt(" ", "__________") & vbCr
                        strReportText += MiniReportFormat.ExpandLineRpt(" ", FormatCurrency(dTotalAmount)) & vbCr

                    End If

                    ' Must close before the next type's command runs on myConnection, which allows
                    ' only one open reader.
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

            ' The grand total block is skipped when nothing was found.
            If mcurTotalAmount > 0 Then
                strReportText = strReportText & vbCr & MiniReportFormat.DashedLineRpt() & vbCr
                strReportText = strReportText & MiniReportFormat.ExpandLineRpt("     " & Await _translations.TranStr(Enums.eScreenID.None, "REPORT TOTAL"), FormatCurrency(mcurTotalAmount)) & vbCr
            End If
            strReportText = strReportText & vbCr & vbCr

            ' Sql holds the query for the last item type read, or the ItemTypes query when there
            ' are no types.
            Return New MiniReportInfo With {.Sql = strSQL, .ReportText = strReportText}
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Any failure is logged and yields Nothing, so callers must check for it.
            Return Nothing
        End Try
    End Function

    Private Shared Function DateParameterValue(value As String) As Object
        If value Is Nothing Then Return DBNull.Value
        Dim s As String = value.Trim()
        ' Strips one pair of surrounding single quotes and undoubles inner quotes, e.g. "'a''b'"
        ' gives "a'b"; a lone "'" is returned unchanged.
        If s.Length >= 2 AndAlso s.StartsWith("'") AndAlso s.EndsWith("'") Then
            s = s.Substring(1, s.Length - 2).Replace("''", "'")
        End If
        Return s
    End Function

End Class
