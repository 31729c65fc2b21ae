' Builds plain-text mini reports from SQL Server data and returns each report's query text
' together with its formatted output in a MiniReportInfo. InventoryLowStock lists inventory items
' whose summed remaining received quantity is under their reorder level. ItemSalesReport loops
' over every item type and runs a second query per type for sales on non-archived, non-voided
' tickets. It uses ItemTypeToString to label each section before translating it. Layout is
' delegated to the MiniReportFormat helpers, and labels go through _translations. Any exception is
' written to ErrorLog and the report function returns Nothing.
Imports System.Drawing.Text
Imports System.Reflection.Emit
Imports System.Text.RegularExpressions
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports PosExtensions.Common
Imports Microsoft.VisualBasic

Partial Public Class MiniReportsManagerScreen
    'this class is for mini reports single sample SQL statements not built in reports
    'those reports are done in the database
    'this report is for testing mini report development and will show both SQL and report code under one procedure

    Private vatTax As Boolean
    Private headerText As MiniReportHeaderText

#Region "Processes"
    ''' <summary>
    ''' Keeps the supplied header text object in the headerText field; a failure during assignment
    ''' is logged rather than thrown to the caller.
    ''' </summary>
    Public Sub New(miniReportHeaderText As MiniReportHeaderText)
        Try
            headerText = miniReportHeaderText
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Maps an item type to the English label used as a section heading in ItemSalesReport, which
    ''' then passes it through translation. Any value not listed, and any exception, yields "ITEM
    ''' TYPE ERROR".
    ''' </summary>
    Function ItemTypeToString(itemType As eItemTypeId) As String
        Try
            Select Case itemType
                Case eItemTypeId.RegularMenuItem : Return "REGULAR MENU ITEM"
                Case eItemTypeId.PizzaMenuItem : Return "PIZZA MENU ITEM"
                Case eItemTypeId.BarMenuItem : Return "BAR MENU ITEM"
                Case eItemTypeId.RetailScannedItem : Return "RETAIL (SCANNED) ITEM"
                Case eItemTypeId.MiscItem : Return "MISC ITEM"
                Case eItemTypeId.Surcharge : Return "SURCHARGE"
                Case eItemTypeId.GiftCard : Return "GIFT CARD"
                Case eItemTypeId.RegularMenuModifier : Return "REGULAR MENU MODIFIER"
                Case eItemTypeId.BarMenuModifier : Return "BAR MENU MODIFIER"
                Case eItemTypeId.PizzaSize : Return "PIZZA SIZE"
                Case eItemTypeId.PizzaStyle : Return "PIZZA STYLE"
                Case eItemTypeId.PizzaTopping : Return "PIZZA TOPPING"
                Case eItemTypeId.PizzaPrepItem : Return "PIZZA PREP ITEM"
                Case eItemTypeId.DeliveryCharge : Return "DELIVERY CHARGE"
                Case eItemTypeId.CarryOutCharge : Return "CARRY OUT CHARGE"
                Case eItemTypeId.ItemInstruction : Return "ITEM INSTRUCTION"
                Case eItemTypeId.CustAcct : Return "CUSTOMER ACCOUNT PAYMENT"
                Case Else : Return "ITEM TYPE ERROR"
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "ITEM TYPE ERROR"
        End Try
    End Function

    ''' <summary>
    ''' Produces the low-stock section: a translated header, one line per item below reorder level,
    ''' and a closing dashed line. If the query returns no rows at all, the text is only the two
    ''' trailing line breaks.
    ''' </summary>
    Public Async Function InventoryLowStock() As Task(Of MiniReportInfo)
        Try
            'build the sql statement
            Dim dpText As String = String.Empty
            Dim overdueText As String
            Dim underScore As Boolean = False
            ' The inner join means an inventory item with no InventoryReceived rows never appears.
            ' Quantity on hand is the sum of QtyRemaining across all of its received batches.
            Dim Sql As String = "Select Inventory.InventoryId, Inventory.ItemName, SUM(InventoryReceived.QtyRemaining) AS SumOfQtyRemaining, Inventory.ReorderLevel, Inventory.MaximumQuantity "
            Sql &= "From Inventory INNER JOIN InventoryReceived ON Inventory.InventoryId = InventoryReceived.InventoryItemId "
            Sql &= "GROUP BY Inventory.ItemName, Inventory.ReorderLevel, Inventory.MaximumQuantity, Inventory.InventoryId ORDER BY Inventory.ItemName "

            Using sqlConnection1 As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                sqlConnection1.Open()
                Using cmd As New SqlClient.SqlCommand(Sql, sqlConnection1)
                    Using reader As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync()
                        If reader.HasRows Then
                            ' The translated header is kept in a variable so it can be stripped
                            ' out again later if no item qualifies.
                            Dim headerLine As String = Await _translations.TranStr(eScreenID.Reports, "IN STOCK/REORDER LEVEL")
                            dpText &= vbCr & MiniReportFormat.ExpandLineRpt(String.Empty, headerLine) & vbCrLf
                            Dim pCode As String
                            Do While Await reader.ReadAsync
                                Dim itemShortcut As String
                                Dim itemName As String = DbHelpers.StringOrDefault(reader("ItemName"), String.Empty)
                                ' Names longer than 18 characters are cut at 18 and marked with
                                ' "...". For example, a 20-character name prints as its first 18
                                ' characters plus "...", which is 21 characters.
                                If itemName.Length > 18 Then
                                    itemShortcut = "..."
                                Else
                                    itemShortcut = ""
                                End If
                                Dim qOh As Double = DbHelpers.DoubleOrDefault(reader("SumOfQtyRemaining"), 0)
                                Dim reorderLevel As Double = DbHelpers.DoubleOrDefault(reader("ReorderLevel"), 0)
                                Dim invId As Integer = DbHelpers.IntOrDefault(reader("InventoryId"), 0)
                                ' An item exactly at its reorder level counts as in stock. For
                                ' example, 5 on hand with a reorder level of 5 is skipped, while
                                ' 4.5 is listed.
                                If qOh >= reorderLevel Then
                                    'nothing printed for items in stock
                                    Continue Do
                                Else
                                    overdueText = dpText
                                    pCode = " " & Left((itemName), 18) + itemShortcut
                                    Dim qOhSt = FormatNumber(qOh, 2)
                                    Dim reorderLevelSt = FormatNumber(reorderLevel, 2)
                                    ' The right column reads "on hand/reorder unit". For example,
                                    ' 3.5 on hand with a reorder level of 5 prints as "3.50/5.00 "
                                    ' followed by the abbreviation from GetInvUnitAbb.
                                    dpText = overdueText & vbCr & MiniReportFormat.ExpandLineRpt(pCode, qOhSt + "/" + reorderLevelSt + " " + Await _miniReportHelpers.GetInvUnitAbb(invId))
                                    'reset these 
                                    overdueText = Nothing
                                    pCode = Nothing
                                    qOhSt = Nothing
                                    reorderLevelSt = Nothing
                                    ' Marks that at least one item was printed, so the
                                    ' empty-result message below is not added.
                                    underScore = True
                                End If
                            Loop
                            ' When rows existed but none were below reorder level, the header text
                            ' is removed and a centred translated message is shown in its place.
                            If underScore = False Then
                                'remove the header
                                dpText = dpText.Replace(headerLine, "")
                                overdueText = dpText
                                dpText = overdueText & vbCr & MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.Reports, "NO ITEMS BELOW REORDER LEVEL"), 40)
                                overdueText = Nothing
                            End If
                            dpText &= vbCr & MiniReportFormat.DashedLineRpt() & vbCrLf
                        End If
                        reader.Close()
                    End Using
                End Using
                sqlConnection1.Close()
            End Using
            ' The two trailing line breaks are appended whether or not the query returned rows.
            dpText &= vbCrLf & vbCrLf
            Return New MiniReportInfo With {.Sql = Sql, .ReportText = dpText}
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds a sales-by-item report grouped under item type headings, with a subtotal per type and
    ''' a grand total. The Sql returned is the last per-type query built, or the item types query if
    ''' there were no types.
    ''' </summary>
    Public Async Function ItemSalesReport() As Task(Of MiniReportInfo)
        Try
            Dim cmd2 As New SqlClient.SqlCommand
            Dim dpText As String = Environment.NewLine
            Dim grandTotal As Double = 0
            Dim Sql As String = "Select ItemTypeId From ItemTypes Order By ItemTypeId Asc"
            Dim scItem As String
            Using sqlConnection1 As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                sqlConnection1.Open()
                ' A second connection is opened because the item types reader on the first
                ' connection stays open while each per-type query runs.
                Using sqlConnection2 As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                    sqlConnection2.Open()
                    Using cmd As New SqlClient.SqlCommand(Sql, sqlConnection1)
                        Using rsItemTypes As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
                            If rsItemTypes.HasRows Then
                                Do While Await rsItemTypes.ReadAsync
                                    ' Line value is Price times Quantity, summed per item name.
                                    ' Items with a price of zero or less and lines with
                                    ' ItemStatusId 3 are excluded.
                                    Sql = "SELECT TicketDetails.ItemName, Sum([Quantity]) AS CountOfItemName, Sum(TicketDetails.Price * Cast(TicketDetails.Quantity as Float)) AS SumOfPrice FROM Tickets INNER JOIN (ItemTypes INNER JOIN "
                                    Sql &= "TicketDetails ON ItemTypes.ItemTypeId = TicketDetails.ItemTypeId) ON Tickets.TicketId = TicketDetails.TicketId Where (((Tickets.Archived) = 0) And ((Tickets.Void) "
                                    ' The current item type id is concatenated into the WHERE
                                    ' clause, so each pass of the outer loop queries only that
                                    ' type.
                                    Sql += "= 0) And ((TicketDetails.Price) > 0) And (TicketDetails.ItemStatusId <> 3) And ((TicketDetails.ItemTypeId) = " & CInt(rsItemTypes("ItemTypeId")) & "))" & " GROUP BY TicketDetails.ItemName Order By TicketDetails.ItemName"
                                    Sql = Sql.Replace("cDbl(TicketDetails.Quantity)", "cast(TicketDetails.Quantity as money)")
                                    Dim rsItems As SqlClient.SqlDataReader
                                    cmd2 = New SqlClient.SqlCommand(Sql, sqlConnection2)
                                    rsItems = Await cmd2.ExecuteReaderAsync()
                                    If rsItems.HasRows Then
                                        Dim rowCount As Integer = 0
                                        Dim itemTypeSalesToday As Double = 0
                                        ' The inner reader is read synchronously, unlike the outer
                                        ' reader.
                                        Do While rsItems.Read
                                            rowCount += 1
                                            itemTypeSalesToday += rsItems("SumOfPrice")
                                            ' The type heading is written only on the first row,
                                            ' so item types with no matching sales produce no
                                            ' section at all.
                                            If rowCount = 1 Then
                                                scItem = dpText
                                                dpText = scItem & MiniReportFormat.CenterLineRpt(" " & Await _translations.TranStr(eScreenID.Reports, ItemTypeToString(CType(rsItemTypes("ItemTypeId"), eItemTypeId))), 40) & Environment.NewLine
                                                scItem = Nothing
                                            End If
                                            ' The item name has leading spaces and asterisks
                                            ' removed and is cut to 14 characters. The count is
                                            ' the summed quantity shown with two decimals; for
                                            ' example, quantities 2 and 1.5 show as "(3.50)".
                                            Dim reportRow As String = " " & Left(LTrim(CType(rsItems("ItemName"), String)).Replace("*", String.Empty), 14) & " (" & FormatNumber(rsItems("CountOfItemName"), 2) & ")"
                                            dpText &= vbCr & MiniReportFormat.ExpandLineRpt(reportRow, FormatCurrency(rsItems("SumOfPrice")))
                                        Loop
                                        ' The type subtotal is added to the grand total only after
                                        ' all of that type's rows are read. It is then printed
                                        ' beneath an underline.
                                        grandTotal += itemTypeSalesToday
                                        dpText &= Environment.NewLine _
                                             & MiniReportFormat.ExpandLineRpt(" ", "__________") & Environment.NewLine
                                        dpText &= MiniReportFormat.ExpandLineRpt(" ", FormatCurrency(itemTypeSalesToday)) & Environment.NewLine
                                    End If
                                    ' The inner reader is closed on every pass so sqlConnection2
                                    ' is free for the next item type's command.
                                    rsItems.Close()
                                Loop
                            End If
                            rsItemTypes.Close()
                        End Using
                    End Using
                    cmd2.Dispose()
                    sqlConnection2.Close()
                End Using
                sqlConnection1.Close()
            End Using

            ' The dashed line and translated report total are added only when the grand total is
            ' positive. When nothing sold, the report is just the leading line break.
            If grandTotal > 0 Then
                dpText &= MiniReportFormat.DashedLineRpt() & Environment.NewLine
                Dim reportTotal As String = Await _translations.TranStr(eScreenID.Reports, "REPORT TOTAL")
                dpText &= MiniReportFormat.ExpandLineRpt("     " & reportTotal, FormatCurrency(grandTotal)) & Environment.NewLine
            End If

            Return New MiniReportInfo With {.Sql = Sql, .ReportText = dpText}
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
