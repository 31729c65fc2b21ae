' Builds a sales-by-item-type mini report. One query sums price times quantity, and quantity
' alone, per item type. It covers non-void tickets in the date range and skips lines whose
' ItemStatusId is 3. Each type prints its description, its quantity and its dollar total, and a
' final line gives both grand totals. The date filter and date heading apply even when
' ManagerReport is True. The SQL and report text come back together, or Nothing after a logged
' failure.
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Partial Public Class MiniReports

    Public Shared Async Function SalesByItemType(ByVal ManagerReport As Boolean, ByVal strStartDateUS As String, ByVal strEndDateUS As String, ByVal strStartDateLocal As String, ByVal strEndDateLocal As String, ByVal VatTax As Boolean, ByVal MiniReportHeaderText As MiniReportHeaderText) As Task(Of LormeTia.MiniReportInfo)

        Dim Result As MiniReportInfo
        Try

            Dim strSql As String = String.Empty
            Dim outtext As String = vbCr

            Dim TotalDollars As Double = 0
            Dim TotalQty As Integer = 0

            outtext += Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)

            ' CountOfItemTypeId is a sum of quantities, not a count of lines: a line of 3 at 2.50
            ' and a line of 1 at 4.00 give 4 and 11.50.
            strSql = "SELECT Sum(TicketDetails.Price * TicketDetails.Quantity) AS SumOfPrice, ItemTypes.ItemTypeId, Sum(TicketDetails.Quantity) AS "
            strSql += "CountOfItemTypeId FROM ItemTypes INNER JOIN (Tickets INNER JOIN TicketDetails "
            strSql += "ON Tickets.TicketId = TicketDetails.TicketId) ON ItemTypes.ItemTypeId = TicketDetails.ItemTypeId "
            strSql = strSql & "Where (Tickets.Void = 0) And (TicketDetails.ItemStatusId <> 3) And Tickets.TimeDateStamp Between " & strStartDateUS & " And " & strEndDateUS
            ' There is no ORDER BY, so the types come in whatever order the server returns.
            strSql += " GROUP BY ItemTypes.ItemTypeId"

            Using cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cn.Open()

                Using cmd As New SqlClient.SqlCommand(strSql, cn)

                    Using dr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync()

                        If dr.HasRows Then
                            While Await dr.ReadAsync()
                                ' Descriptions are cut to 20 characters before the quantity in
                                ' parentheses is added.
                                outtext += MiniReportFormat.ExpandLineRpt("   " + Left(Await _miniReportHelpers.FormatItemTypeDescription(Convert.ToInt32(dr("ItemTypeId"))), 20) + " (" + Convert.ToString(dr("CountOfItemTypeId")) + ")", FormatCurrency(Convert.ToDouble(dr("SumOfPrice")))) + vbCr

                                TotalDollars += Convert.ToDouble(dr("SumOfPrice"))
                                TotalQty += Convert.ToInt32(dr("CountOfItemTypeId"))
                            End While

                            ' A dotted rule sits at the right edge, under the dollar column.
                            outtext += MiniReportFormat.ExpandLineRpt(String.Empty, "........") + vbCr

                            outtext += MiniReportFormat.ExpandLineRpt("   " + Await _translations.TranStr(eScreenID.MiniReports, "TOTAL SALES") + " (" + TotalQty.ToString + ")", FormatCurrency(TotalDollars)) + vbCr

                            ' The six trailing breaks print only when rows exist; an empty result
                            ' leaves just the date range.
                            outtext += vbCr + vbCr
                            outtext += vbCr + vbCr
                            outtext += vbCr + vbCr
                        End If

                        dr.Close()
                    End Using
                    cmd.Dispose()
                End Using

                cn.Close()
                cn.Dispose()
            End Using

            ' Result is set on both the success and failure paths and returned once, after the
            ' Try.
            Result = New MiniReportInfo() With {
                .Sql = strSql,
                .ReportText = outtext
            }

        Catch ex As Exception
            WriteErrorLog(ex)
            Result = Nothing
        End Try

        Return Result

    End Function


End Class
