' Builds two plain-text mini reports for the reports screen: one lists surcharged tickets with a
' surcharge total, the other lists inventory usage rows not tied to a ticket line, with a cost
' total. SurchargeDetails reads tickets through the Entity Framework context, while
' InventoryShrinkage runs a raw SQL join through SqlClient. Both translate their labels through
' the shared _translations object and lay out lines with ExpandLineRpt and CenterLineRpt. Each
' wraps its text in a MiniReportInfo; if an exception is thrown, it is logged and Nothing is
' returned.
Imports System.Security
Imports System.Data.Entity
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports PosExtensions.Common
Imports PosExtensions.TicketFunctionsScreen
Imports PosExtensions.Utilities

Partial Public Class MiniReportsManagerScreen

    Public Async Function SurchargeDetails() As Task(Of MiniReportInfo)
        '==================================================================================
        ' Description: Handle Surcharges
        '==================================================================================
        Try

            Using db As New AppDBContext

                Dim totalSurcharges As Double = 0
                Dim surchargeWordTotal = Await _translations.TranStr(eScreenID.PointOfSale, "ORDER")
                Dim totalWord = Await _translations.TranStr(eScreenID.PointOfSale, "TOTAL")
                ' The report text starts with a newline, so the output opens with a blank line.
                Dim r As String = Environment.NewLine

                ' Only unarchived, non-void tickets with a positive surcharge are loaded; in SQL a
                ' null SurchargeAmount fails the > 0 test and is left out.
                Dim ts = Await db.Tickets.Where(Function(x) x.Archived = False AndAlso
                                                            x.Void = False AndAlso
                                                            x.SurchargeAmount > 0).ToListAsync()

                If ts.Count > 0 Then
                    For Each t In ts
                        totalSurcharges += t.SurchargeAmount.GetValueOrDefault()
                        ' Each ticket gives one line: the left part holds the translated word, the
                        ' ticket number and the surcharge text, and the right part holds the
                        ' formatted amount. For example, ticket 42 with 3.5 shows #42 on the left
                        ' and 3.5 as currency on the right.
                        r &= ExpandLineRpt($"   {surchargeWordTotal} #{t.TicketId} {t.SurchargeText}", $"{FormatCurrency(t.SurchargeAmount)}") &
                                Environment.NewLine
                    Next
                    r &= ExpandLineRpt("   ", "=====") & Environment.NewLine
                    r &= ExpandLineRpt($"   {totalWord}", $"{FormatCurrency(totalSurcharges)}") & Environment.NewLine
                Else
                    ' The value 40 is the width passed to CenterLineRpt for the empty-result
                    ' message.
                    r &= CenterLineRpt(Await _translations.TranStr(eScreenID.PointOfSale, "NO SURCHARGES FOUND"), 40)
                End If


                r &= Environment.NewLine

                ' Sql is empty because the data came through the context and not from a query
                ' string.
                Dim cm As New MiniReportInfo With {
                    .Sql = "",
                    .ReportText = r
                }

                Return cm

            End Using

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
        End Try

        ' This line is reached only when an exception was caught above.
        Return Nothing

    End Function

    Public Shared Async Function InventoryShrinkage() As Task(Of MiniReportInfo)
        '==================================================================================
        ' Description: Handle Inventory Shrinkage
        '==================================================================================
        Try

            Dim sql As String = String.Empty
            Dim r As String = vbCr
            Dim mu As String
            Dim wh As String
            Dim shrinkageTotal As Double = 0

            sql = "Select InventoryUsage.*, Inventory.ItemName, InventoryUnits.InventoryUnit "
            sql &= "From Inventory Inner Join InventoryUnits ON Inventory.InventoryUnitId = InventoryUnits.InventoryUnitId "
            sql &= "Inner Join InventoryUsage ON Inventory.InventoryId = InventoryUsage.InventoryItemId "
            ' TicketDetailsId = 0 selects usage rows that are not linked to a ticket detail line;
            ' these rows form the shrinkage list.
            sql &= "Where TicketDetailsId = 0 And Archived = 0"

            Using cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlClient.SqlCommand(sql, cn)
                    Using rs As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync()

                        If rs.HasRows Then
                            r &= vbCr & ExpandLineRpt(String.Empty, Await _translations.TranStr(eScreenID.PointOfSale, "SHRINKAGE QTY/COST")) & vbCr

                            Do While Await rs.ReadAsync()
                                ' Rows with no item name are skipped, so their cost is not added
                                ' to the total either.
                                If IsDBNullStd(rs!ItemName) = True Then Continue Do

                                ' Names longer than 18 characters are cut to 18 and followed by
                                ' "...". For example, a 25-character name prints as its first 18
                                ' characters plus the dots.
                                If Len(rs!ItemName) > 18 Then wh = "..." Else wh = String.Empty
                                mu = StringOrDefault(rs!InventoryUnit, "-")
                                ' A null Cost counts as 0, both in the printed line and in the
                                ' running total.
                                Dim tc As String = FormatCurrency(DoubleOrDefault(rs!Cost, 0))
                                shrinkageTotal += DoubleOrDefault(rs!Cost, 0)
                                ' The user's name is looked up with a separate awaited call for
                                ' each row.
                                Dim userName As String = Await MiscUtilities.UserFullNameFirstLast(IntOrDefault(rs!UserId, 0))

                                ' A missing timestamp is shown as the current time.
                                Dim ts As Date = DateOrDefault(rs!TimeStamp, Now)
                                r &= Environment.NewLine & ExpandLineRpt(" " & Left(Convert.ToString(rs!ItemName), 18) & wh,
                                                   "-" & FormatNumber(Convert.ToDouble(rs!QtyUsed), 2) & " " & mu &
                                                   "/" & FormatCurrency(tc)) &
                                    Environment.NewLine & ExpandLineRpt(" " & userName, ts.ToString)

                                r &= Environment.NewLine
                            Loop
                            r &= vbCrLf & DashedLineRpt() & vbCr

                            r &= ExpandLineRpt("     " & Await _translations.TranStr(
                                eScreenID.PointOfSale, "REPORT TOTAL"),
                                                     FormatCurrency(shrinkageTotal)) & vbCr
                            r &= DashedLineRpt() & vbCr
                        Else
                            r &= CenterLineRpt(Await _translations.TranStr(eScreenID.PointOfSale, "NO INVENTORY SHRINKAGE FOUND"), 40)
                        End If


                        ' The enclosing Using blocks also dispose the reader, the command and the
                        ' connection when they exit.
                        rs.Close()
                        cmd.Dispose()
                        cn.Close()
                        cn.Dispose()
                    End Using
                End Using
            End Using

            r &= vbCr & vbCr

            ' The query text is returned along with the report.
            Dim cm As New MiniReportInfo With {
                .Sql = sql,
                .ReportText = r
            }

            Return cm

        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
        End Try

        Return Nothing

    End Function

End Class
