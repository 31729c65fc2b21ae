' Builds the plain-text inventory shrinkage mini report from usage rows not tied to a ticket
' detail (TicketDetailsId = 0), joined to each item's name and unit. Each row prints as a
' quantity/cost line and a user/timestamp line, and a cost total follows. A normal report filters
' by the US-format date range, passed as parameters after DateLiteralValue strips any SQL quoting,
' and prints the local range on top. A manager report instead takes all unarchived rows. The SQL
' and report text are returned together, or Nothing after logging any exception.
Imports LormeTia
Imports LormeTia.Enums
Imports PosExtensions.MiniReport.Common
Imports PosExtensions.Common.DbHelpers
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog
Imports System.Data.Common
Imports System.Data.SqlClient
Partial Public Class MiniReports

    Public Shared Async Function InventoryShrinkage(managerReport As Boolean, startDateUS As String, endDateUS As String, startDateLocal As String, endDateLocal As String, miniReportHeaderText As MiniReportHeaderText) As Task(Of MiniReportInfo)

        Try

            Dim sSQL = String.Empty

            Dim sReport = "" & vbCr

            Dim ItemName As String
            Dim InvUnit As String
            Dim CostText As String

            Dim TotalCost As Double = 0

            sSQL = "Select InventoryUsage.*, Inventory.ItemName, InventoryUnits.InventoryUnit "
            sSQL += "From Inventory Inner Join InventoryUnits ON Inventory.InventoryUnitId = InventoryUnits.InventoryUnitId "
            sSQL += "Inner Join InventoryUsage ON Inventory.InventoryId = InventoryUsage.InventoryItemId "

            ' This WHERE choice and the parameter block below must stay in step, because only the
            ' non-manager query references @StartDate and @EndDate.
            If managerReport = False Then

                sReport += Await _miniReportHelpers.PrintDateRange(startDateLocal, endDateLocal)

                sSQL += "Where TicketDetailsId = 0 And (TimeStamp Between @StartDate And @EndDate)"
            Else
                sSQL += "Where TicketDetailsId = 0 And Archived = 0"
            End If

            Using SwSQLConnection As New SqlConnection(ConnString(False))
                SwSQLConnection.Open()

                Dim SwSQLCommand As SqlCommand
                SwSQLCommand = New SqlCommand(sSQL, SwSQLConnection)

                If managerReport = False Then
                    SwSQLCommand.Parameters.AddWithValue("@StartDate", DateLiteralValue(startDateUS))
                    SwSQLCommand.Parameters.AddWithValue("@EndDate", DateLiteralValue(endDateUS))
                End If

                Dim SwSQLReader As SqlDataReader
                SwSQLReader = Await SwSQLCommand.ExecuteReaderAsync

                ' HasRows is true even if every row has a null ItemName, and then the header and a
                ' zero total still print.
                If SwSQLReader.HasRows Then

                    sReport += vbCr _
                             & MiniReportFormat.ExpandLineRpt(String.Empty, Await _translations.TranStr(eScreenID.MiniReports, "SHRINKAGE QTY/COST")) & vbCr

                    Do While Await SwSQLReader.ReadAsync

                        ' Rows without an item name are skipped entirely, so their cost never
                        ' reaches TotalCost.
                        If IsDBNullStd(SwSQLReader("ItemName")) = False Then

                            ' Left below cuts the name to 18 characters, and this suffix marks the
                            ' cut, so a 20-character name prints as its first 18 plus "...".
                            If Len(SwSQLReader("ItemName")) > 18 Then
                                ItemName = "..."
                            Else
                                ItemName = String.Empty
                            End If

                            InvUnit = StringOrDefault(SwSQLReader("InventoryUnit"), "-")
                            CostText = FormatCurrency(DoubleOrDefault(SwSQLReader("Cost"), 0))
                            TotalCost += DoubleOrDefault(SwSQLReader("Cost"), 0)

                            Dim userFullName As String = Await MiscUtilities.UserFullNameFirstLast(IntOrDefault(SwSQLReader("UserId"), 0))
                            ' A null TimeStamp falls back to the current time instead of failing
                            ' the row.
                            Dim timeStamp As Date = DateOrDefault(SwSQLReader("TimeStamp"), Now)

                            ' Quantity is printed negated with two decimals, so a QtyUsed of 1.5
                            ' in unit oz reads "-1.50 oz/" followed by the cost.
                            sReport += Environment.NewLine & MiniReportFormat.ExpandLineRpt(" " & Left(Convert.ToString(SwSQLReader("ItemName")), 18) & ItemName, "-" & FormatNumber(Convert.ToDouble(SwSQLReader("QtyUsed")), 2) & " " & InvUnit & "/" & FormatCurrency(CostText))
                            sReport += Environment.NewLine & MiniReportFormat.ExpandLineRpt(" " & userFullName, timeStamp.ToString)
                            sReport += Environment.NewLine

                        End If

                    Loop

                    ' The total is the sum of raw Cost values from the printed rows, with a null
                    ' Cost counted as 0.
                    sReport += vbCrLf + MiniReportFormat.DashedLineRpt() & vbCr

                    sReport += MiniReportFormat.ExpandLineRpt("     " & Await _translations.TranStr(eScreenID.MiniReports, "REPORT TOTAL"), _
                                                               FormatCurrency(TotalCost)) & vbCr
                    sReport += MiniReportFormat.DashedLineRpt() & vbCr

                Else

                    ' When the query returns no rows, only this centered 40-character message is
                    ' added, with no header or total.
                    sReport += MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.MiniReports, "NO INVENTORY SHRINKAGE FOUND"), 40)

                End If

                SwSQLReader.Close()
                SwSQLCommand.Dispose()

                SwSQLConnection.Close()
                SwSQLConnection.Dispose()
            End Using

            sReport += vbCr & vbCr

            ' Sql is returned with the text, holding the WHERE clause that was actually run.
            Return New MiniReportInfo With {.Sql = sSQL, .ReportText = sReport}

        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Turns a possibly quoted SQL date literal into a bare parameter value. It trims the text, and
    ''' if the text is wrapped in single quotes it removes them and un-doubles inner quotes, so
    ''' "'ab''c'" becomes "ab'c". Nothing gives an empty string, and unquoted text comes back
    ''' trimmed.
    ''' </summary>
    Private Shared Function DateLiteralValue(dateText As String) As String
        If dateText Is Nothing Then Return String.Empty
        Dim value As String = dateText.Trim()
        If value.Length >= 2 AndAlso value.StartsWith("'") AndAlso value.EndsWith("'") Then
            value = value.Substring(1, value.Length - 2).Replace("''", "'")
        End If
        Return value
    End Function

End Class
