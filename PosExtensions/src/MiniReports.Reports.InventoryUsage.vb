' Builds an inventory usage mini report. One query links usage rows to the ticket lines that
' consumed them, keeping non-void tickets and lines whose ItemStatusId is not 3. It sums quantity
' and cost per inventory item, ordered by item name. Each item prints two lines: its usage with a
' unit abbreviation, then its cost with the stock still remaining. The costs add up to a centred
' total. Manager mode swaps the date range for unarchived tickets; the SQL and report text are
' returned together, or Nothing after a logged failure.
Imports System.Data.SqlClient
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports SettingsHelpers


Partial Public Class MiniReports
    Public Shared Async Function RunInventory(ManagerReport As Boolean, strStartDateUS As String, strEndDateUS As String, strStartDateLocal As String, strEndDateLocal As String, VatTax As Boolean, MiniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)

        Try

            Dim sSql As String = String.Empty
            Dim PrintText As String = vbCr
            Dim LineItem As String
            Dim TotalCost As Double = 0

            sSql = "Select Inventory.ItemName, Inventory.InventoryId, SUM(InventoryUsage.QtyUsed) AS SumOfQtyUsed, SUM(InventoryUsage.Cost) AS SumOfCost "
            sSql = sSql & "From (InventoryItemAssignments INNER JOIN Inventory ON (InventoryItemAssignments.InventoryId = Inventory.InventoryId) "
            sSql = sSql & "And (InventoryItemAssignments.InventoryId = Inventory.InventoryId)) "
            sSql = sSql & "INNER JOIN ((Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId) "
            sSql = sSql & "INNER JOIN InventoryUsage ON TicketDetails.TicketDetailsId = InventoryUsage.TicketDetailsId) "
            sSql = sSql & "ON (InventoryUsage.InventoryItemId = Inventory.InventoryId) And "
            sSql = sSql & "(InventoryItemAssignments.ItemId = TicketDetails.ItemId) And "
            sSql = sSql & "(InventoryItemAssignments.ItemTypeId = TicketDetails.ItemTypeId) "
            ' The manager report prints no date heading and covers every unarchived ticket,
            ' whatever its date.
            If ManagerReport Then
                sSql = sSql & "Where (((Tickets.Archived) = 0) And ((Tickets.Void) = 0) And (TicketDetails.ItemStatusId <> 3)) "
            Else
                PrintText &= Await _miniReportHelpers.PrintDateRange(strStartDateLocal, strEndDateLocal)
                ' The dates go into the SQL as they stand, so they must be complete SQL literals;
                ' both bounds are inclusive.
                sSql = sSql & "Where (Tickets.TimeDateStamp >= " & strStartDateUS & " And Tickets.TimeDateStamp <= " & strEndDateUS & ") And "
                sSql = sSql & "(((Tickets.Void) = 0) And (TicketDetails.ItemStatusId <> 3)) "
            End If

            ' Grouping by both ItemName and InventoryId keeps two items with the same name on
            ' separate lines.
            sSql = sSql & "GROUP BY Inventory.ItemName, Inventory.InventoryId ORDER BY Inventory.ItemName"

            Using dbConnection As New SqlConnection(ConnectionString.ConnString(False))

                dbConnection.Open()

                Using dbComm As New SqlClient.SqlCommand(sSql, dbConnection)

                    Using dbRead As SqlClient.SqlDataReader = Await dbComm.ExecuteReaderAsync

                        ' With no rows, no item lines or total print; the report is only the date
                        ' range and the trailing breaks.
                        If dbRead.HasRows Then
                            Do While Await dbRead.ReadAsync()
                                ' Names are cut to 20 characters, with no marker for the cut.
                                LineItem = " " & Left(Convert.ToString(dbRead("ItemName")), 20)
                                Dim LineTotal As String = FormatNumber(dbRead("SumOfQtyUsed"), 2)
                                Dim LineUnit As String = Await _miniReportHelpers.GetInvUnitAbb(Convert.ToInt32(dbRead("InventoryId")))
                                PrintText = PrintText & vbCr & MiniReportFormat.ExpandLineRpt(LineItem, LineTotal & " " & LineUnit)




                                ' A null SumOfCost makes CDbl throw, which ends in the Catch with
                                ' Nothing returned.
                                LineItem = " " & Await _translations.TranStr(eScreenID.Reports, "Cost") & ": " & FormatCurrency(CDbl(dbRead("SumOfCost")))
                                ' In Stock is the item's current remaining quantity from
                                ' InventoryHelpers, not a figure for the report period, so
                                ' rerunning a past range can show a different stock.
                                PrintText = PrintText & vbCr & MiniReportFormat.ExpandLineRpt(LineItem, " " & Await _translations.TranStr(eScreenID.Reports, "In Stock") & ": " & FormatNumber(Await InventoryModule.InventoryHelpers.GetInventoryItemQuantityRemaining(Convert.ToInt32(dbRead("InventoryId"))), 2) & " " & Await _miniReportHelpers.GetInvUnitAbb(Convert.ToInt32(dbRead("InventoryId")))) & vbCr

                                TotalCost += CDbl(dbRead("SumOfCost"))
                            Loop

                            PrintText = PrintText & vbCr & MiniReportFormat.DashedLineRpt() & vbCr
                            ' The total cost is centred in 40 columns under a dashed line.
                            PrintText = PrintText & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.Reports, "TOTAL COST") & ": " & FormatCurrency(TotalCost), 40) & vbCr

                        End If

                        dbRead.Close()
                        dbComm.Dispose()
                        dbConnection.Close()
                        dbConnection.Dispose()
                    End Using
                End Using
            End Using

            PrintText = PrintText & vbCr & vbCr

            Return New MiniReportInfo With {.Sql = sSql, .ReportText = PrintText}

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function
End Class
