' Builds a plain-text inventory usage report from the database and returns it together with the
' query that produced it. The query totals quantity used and cost for each inventory item. Each
' item gets two report lines: the first shows the name and the quantity used, and the second shows
' the cost and the current stock on hand. A running cost total is printed centred beneath a dashed
' line.
Imports LormeTia
Imports PosExtensions.InventoryModule

Partial Public Class MiniReportsManagerScreen

    ''' <summary>
    ''' Any exception is logged and turns into a Nothing result, so callers must check for it before
    ''' reading the report.
    ''' </summary>
    Public Async Function RunInventory() As Task(Of MiniReportInfo)
        Try
            Dim sResults As String = String.Empty
            Dim dSum As Double = 0

            ' Sums usage per inventory item over the details of unarchived tickets, skipping
            ' details whose status id is 3. A usage row counts only if an item assignment matches
            ' the detail's item and item type.
            Dim sSql As String = "Select Inventory.ItemName, " &
    "Inventory.InventoryId, " &
    "SUM(InventoryUsage.QtyUsed) AS SumOfQtyUsed, " &
    "SUM(InventoryUsage.Cost) AS SumOfCost " &
"From (InventoryItemAssignments " &
    "INNER JOIN Inventory " &
            "ON (InventoryItemAssignments.InventoryId = Inventory.InventoryId) " &
            "And (InventoryItemAssignments.InventoryId = Inventory.InventoryId)) " &
"INNER JOIN ((Tickets " &
    "INNER JOIN TicketDetails " &
            "ON Tickets.TicketId = TicketDetails.TicketId) " &
    "INNER JOIN InventoryUsage " &
        "ON TicketDetails.TicketDetailsId = InventoryUsage.TicketDetailsId) " &
        "ON (InventoryUsage.InventoryItemId = Inventory.InventoryId) And " &
        "(InventoryItemAssignments.ItemId = TicketDetails.ItemId) And " &
        "(InventoryItemAssignments.ItemTypeId = TicketDetails.ItemTypeId) " &
        "Where (((Tickets.Archived) = 0) And (TicketDetails.ItemStatusId <> 3)) " &
        "GROUP BY " &
        "Inventory.ItemName, " &
        "Inventory.InventoryId " &
        "ORDER BY " &
        "Inventory.ItemName"

            'BUILD ROWS OF DATA...
            Using SqlConn = New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                SqlConn.Open()
                Dim SqlComm As New SqlClient.SqlCommand(sSql, SqlConn)
                Dim sdr As SqlClient.SqlDataReader = Await SqlComm.ExecuteReaderAsync()

                ' With no rows, neither the dashed line nor the total is written, so the report
                ' text is just the trailing line breaks.
                If sdr.HasRows Then
                    Do While Await sdr.ReadAsync()
                        Dim sItemName As String
                        ' Cuts the name to 20 characters and adds a leading space, keeping it
                        ' short for the left side of the expanded line.
                        sItemName = " " & Microsoft.VisualBasic.Strings.Left(sdr.Item("ItemName"), 20)

                        ' Formats to two decimals, so a summed 12.5 shows as "12.50" before the
                        ' unit abbreviation is appended.
                        Dim sQty As String = Microsoft.VisualBasic.Strings.FormatNumber(sdr.Item("SumOfQtyUsed"), 2)


                        sResults &= vbCr & MiniReportFormat.ExpandLineRpt(sItemName, sQty & " " & Await _miniReportHelpers.GetInvUnitAbb(sdr.Item("InventoryId")))

                        Dim sCost As String = " " & Await _translations.TranStr(Enums.eScreenID.MiniReportsScreen, "Cost") & ": " & Microsoft.VisualBasic.Strings.FormatCurrency(CDbl(sdr.Item("SumOfCost")))

                        Dim sInStock = Await _translations.TranStr(Enums.eScreenID.MiniReportsScreen, "In Stock")

                        ' Stock on hand is fetched with a separate await for every row, so it is
                        ' not limited to the tickets this query covers.
                        Dim qty As Double = Await InventoryHelpers.GetInventoryItemQuantityRemaining(sdr.Item("InventoryId"))
                        Dim sPull As String = Microsoft.VisualBasic.Strings.FormatNumber(qty, 2)
                        Dim sUnit As String = Await _miniReportHelpers.GetInvUnitAbb(sdr.Item("InventoryId"))

                        sResults &= vbCr & MiniReportFormat.ExpandLineRpt(sCost, " " & sInStock & ": " & sPull & " " & sUnit) & vbCrLf

                        ' Adds the raw cost rather than the formatted text, so currency rounding
                        ' on each line does not skew the total.
                        dSum += CDbl(sdr.Item("SumOfCost"))
                    Loop

                    sResults &= vbCr & MiniReportFormat.DashedLineRpt() & vbCrLf

                    Dim sText = sResults
                    ' The total line is centred within a 40-character width.
                    sResults = sText & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(Enums.eScreenID.MiniReportsScreen, "TOTAL COST") & ": " & Microsoft.VisualBasic.Strings.FormatCurrency(dSum), 40) & vbCrLf
                End If
                sdr.Close()
                SqlComm.Dispose()
                SqlConn.Close()
                SqlConn.Dispose()
            End Using


            sResults &= vbCrLf & vbCrLf

            Return New MiniReportInfo With {.Sql = sSql, .ReportText = sResults}

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

End Class
