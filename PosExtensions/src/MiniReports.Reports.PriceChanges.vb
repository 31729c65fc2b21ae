' Lists every ticket line whose Price differs from its OriginalPrice, skipping voided tickets.
' Each entry gives the order number and type, server, item, both prices, quantity and the signed
' difference, and a total of all differences follows. ManagerReport chooses between a date-range
' filter with a printed date heading and a filter on non-archived tickets. Labels are translated
' for the Printing screen and laid out through MiniReportFormat; the method returns the SQL and
' text in a MiniReportInfo, or Nothing after logging.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports MiniReportFormat
Imports PosExtensions.Common
Imports SettingsHelpers

Partial Public Class MiniReports

#Region "Formatted Reports"
    ' Function: PriceChanges 
    Public Shared Async Function PriceChanges(ManagerReport As Boolean, strStartDateUS As String, strEndDateUS As String, strStartDateLocal As String,
                                              strEndDateLocal As String, VatTax As Boolean, MiniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)
        Try

            Dim strSql As String = String.Empty
            Dim sLine As String = vbCr
            Dim dDifference As Double = 0
            Dim dTotalDifference As Double = 0
            Dim rdr As SqlDataReader


            strSql = "Select Tickets.TicketId, Tickets.UserId, Tickets.OrderTypeId, TicketDetails.ItemName, TicketDetails.OriginalPrice, " &
                                  "TicketDetails.Price, TicketDetails.Quantity "

            strSql &= "From Tickets Inner Join TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "

            ' Comparing OriginalPrice with Price in SQL means only changed lines come back, so an
            ' empty reader means no price changes at all in the chosen scope.
            strSql &= "Where (TicketDetails.OriginalPrice <> TicketDetails.Price) And (Void = 0) "


            ' The dates go into the SQL text as given, so the US strings must already be SQL-ready
            ' date literals.
            If ManagerReport = False Then
                Dim tempVar As String = sLine
                sLine = tempVar & Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)
                strSql = strSql & "And (Tickets.TimeDateStamp >= " & strStartDateUS & " And Tickets.TimeDateStamp <= " & strEndDateUS & ")"
            Else
                strSql += "And (Tickets.Archived = 0)"
            End If

            If VatTax = True Then
                strSql = strSql.Replace(" +[Tax1]+[Tax2]+[Tax3]", String.Empty)
            End If


            Using NewCon As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                NewCon.Open()

                Dim GetReport As New SqlCommand(strSql, NewCon)
                rdr = Await GetReport.ExecuteReaderAsync
                If rdr.HasRows = True Then
                    Do While Await rdr.ReadAsync()
                        sLine = sLine & vbCr & ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Printing, "ORDER") & "# " & Convert.ToString(rdr("TicketId")), Await _miniReportHelpers.GetOrderTypeNameFromID(Convert.ToInt32(rdr("OrderTypeId"))))
                        sLine = sLine & vbCr & ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Printing, "SERVER") & ":", Await PosExtensions.Utilities.MiscUtilities.UserFirstLastInitial(Convert.ToInt32(rdr("UserId"))))
                        ' A null item name leaves out the ITEM line; a non-null one is cut to its
                        ' first 20 characters.
                        If PosExtensions.Common.DbHelpers.IsDBNullStd(rdr("ItemName")) = False Then
                            sLine = sLine & vbCr & ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Printing, "ITEM") & ":", Microsoft.VisualBasic.Strings.Left(Convert.ToString(rdr("ItemName")), 20))
                        End If

                        sLine = sLine & vbCr & ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Printing, "ORIGINAL PRICE") & ":", Microsoft.VisualBasic.Strings.FormatCurrency(rdr("OriginalPrice")))
                        sLine = sLine & vbCr & ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Printing, "New PRICE") & ":", Microsoft.VisualBasic.Strings.FormatCurrency(rdr("Price")))
                        sLine = sLine & vbCr & ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Printing, "QUANTITY") & ":", Convert.ToString(rdr("Quantity")))

                        ' The difference is (original minus new) times quantity. For example,
                        ' original 5.00, new 4.00 and quantity 2 give 2.00, printed as "- " and
                        ' the amount because the price went down. Original 4.00, new 5.00 and
                        ' quantity 1 give -1.00, printed as "+ " and 1.00.
                        dDifference = (Convert.ToDouble(rdr("OriginalPrice")) - Convert.ToDouble(rdr("Price"))) * Convert.ToDouble(rdr("Quantity"))
                        dTotalDifference += dDifference

                        ' A zero difference falls into the Else branch and is printed with "+".
                        If dDifference > 0 Then
                            sLine = sLine & vbCr & ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Printing, "DIFFERENCE") & ":", "- " & Microsoft.VisualBasic.Strings.FormatCurrency(Math.Abs(dDifference))) & vbCr
                        Else
                            sLine = sLine & vbCr & ExpandLineRpt(" " & Await _translations.TranStr(eScreenID.Printing, "DIFFERENCE") & ":", "+ " & Microsoft.VisualBasic.Strings.FormatCurrency(Math.Abs(dDifference))) & vbCr
                        End If


                    Loop
                    ' The total uses the same inverted sign rule as each line, so a net reduction
                    ' shows with "-", and it is framed by dashed lines.
                    sLine = sLine & vbCr & DashedLineRpt() & vbCr
                    If dTotalDifference > 0 Then
                        sLine = sLine & ExpandLineRpt("     " & Await _translations.TranStr(eScreenID.Printing, "TOTAL DIFFERENCE"), "- " & Microsoft.VisualBasic.Strings.FormatCurrency(Math.Abs(dTotalDifference))) & vbCr
                    Else
                        sLine = sLine & ExpandLineRpt("     " & Await _translations.TranStr(eScreenID.Printing, "TOTAL DIFFERENCE"), "+ " & Microsoft.VisualBasic.Strings.FormatCurrency(Math.Abs(dTotalDifference))) & vbCr
                    End If

                    sLine = sLine & DashedLineRpt() & vbCr
                Else
                    ' Centred within 40 characters, this message is the only body when no changed
                    ' line matches.
                    sLine &= vbCr & CenterLineRpt(Await _translations.TranStr(eScreenID.Printing, "NO PRICE CHANGES FOUND"), 40)
                End If

                rdr.Close()
                GetReport.Dispose()
                NewCon.Close()
                NewCon.Dispose()
            End Using
            sLine &= vbCr

            Return New MiniReportInfo With {.Sql = strSql, .ReportText = sLine}

        Catch ex As System.Exception
            ErrorLog.WriteErrorLog(ex, "PriceChanges", "C:\Users\Developer\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Reports\Mini\MiniReports.Reports.vb", 1429)
            Return Nothing
        End Try
    End Function

#End Region

End Class
