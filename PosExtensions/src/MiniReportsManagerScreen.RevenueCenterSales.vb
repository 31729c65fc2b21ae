' Builds a plain-text mini report of sales subtotals by revenue center. It loads the revenue
' centers, then runs one query per center to read price × quantity for each matching ticket line,
' and adds up the rows in code. A last query gathers lines whose center id is zero or below into
' an "UNASSIGNED" line. A grand total shared across all queries goes under a rule at the end. Any
' exception is logged and the result is Nothing.
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Partial Public Class MiniReportsManagerScreen

  Private Async Function SalesByRevenueCenter() As Task(Of MiniReportInfo)

    Try

      Dim RevenueCenters As New List(Of RevenueCenter)

      Dim RptText As String
      Dim Sql As String

      Dim dblSubTotal As Double
      Dim dblSumSubTotal As Double

      Dim dr As SqlDataReader
      Dim newSqlConnection As SqlConnection
      Dim newSqlCommand As SqlCommand

      Dim UnassignedPrinted As Boolean = False

      '
      ' Get Revenue Centers
      '
      RevenueCenters = New List(Of RevenueCenter)((Await OrderEntry.GetRevenueCenters("")))

      Sql = String.Empty

      dblSubTotal = 0
      dblSumSubTotal = 0

      ' Build report text by Revenue Center
      RptText = String.Empty
      ' The header depends only on centers existing, so unassigned lines can still appear without
      ' it.
      If RevenueCenters.Count > 0 Then
        RptText = RptText + vbCr + MiniReportFormat.CenterLineRpt(Await _translations.TranStr(eScreenID.mcPOSScreen, "SUBTOTAL BY REVENUE CENTER"), 40) + vbCrLf
      End If

      For Each ahh In RevenueCenters

        ' Each row is a single line's amount, not a SQL sum, so totals come from the read loop
        ' below.
        Sql = "Select (TicketDetails.Price * TicketDetails.Quantity) AS SumOfPrice From Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "
        Sql += "Where (TicketDetails.Price>0) And (Tickets.Archived = 0) AND (Tickets.Void = 0) AND (TicketDetails.ItemStatusId <> 3) And (RevenueCenterId = @RevenueCenterId)"

        dblSubTotal = 0

        newSqlConnection = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
        Try
          newSqlConnection.Open()

          newSqlCommand = New SqlCommand(Sql, newSqlConnection)
          newSqlCommand.Parameters.AddWithValue("@RevenueCenterId", ahh.RevenueCenterId)
          dr = Await newSqlCommand.ExecuteReaderAsync

          If dr.HasRows = True Then

            ' Set by any query that returns rows, per center or unassigned; it alone decides
            ' whether totals are printed.
            UnassignedPrinted = True

            Do While Await dr.ReadAsync()
              ' For example, lines of 2 × 5.00 and 1 × 3.50 give 13.50.
              dblSubTotal = dblSubTotal + dr("SumOfPrice")
            Loop

            dblSumSubTotal += dblSubTotal

            ' A center whose query returns no rows gets no line at all.
            RptText = RptText + MiniReportFormat.ExpandLineRpt("   " + ahh.RevenueCenter1, FormatCurrency(dblSubTotal)) + vbCrLf

          End If
          newSqlCommand.Dispose()

          dr.Close()
          newSqlConnection.Close()
          newSqlConnection.Dispose()
        Finally
          ' Runs even if the query or read throws; the exception then reaches the outer Catch.
          newSqlConnection.Dispose()
        End Try
      Next

      Sql = "Select (TicketDetails.Price * TicketDetails.Quantity) AS SumOfPrice "
      Sql += "From Tickets INNER JOIN TicketDetails ON Tickets.TicketId = TicketDetails.TicketId "
      ' Catches lines with no positive center id.
      Sql += "Where (TicketDetails.Price>0) And (Tickets.Archived = 0) AND (Tickets.Void = 0) AND (TicketDetails.ItemStatusId <> 3) And (RevenueCenterId <= 0)"

      dblSubTotal = 0
      newSqlConnection = New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
      Try
        newSqlConnection.Open()
        newSqlCommand = New SqlCommand(Sql, newSqlConnection)
        dr = Await newSqlCommand.ExecuteReaderAsync

        If dr.HasRows = True Then

          UnassignedPrinted = True

          Do While Await dr.ReadAsync
            dblSubTotal = dblSubTotal + dr("SumOfPrice")
          Loop

          ' This is added before the positive check, so a zero or negative sum still changes the
          ' grand total while printing no line.
          dblSumSubTotal += dblSubTotal

          If dblSubTotal > 0 Then

            RptText = RptText + MiniReportFormat.ExpandLineRpt("   " + Await _translations.TranStr(eScreenID.mcPOSScreen, "UNASSIGNED"), FormatCurrency(dblSubTotal)) + vbCrLf

          End If

        End If

        newSqlCommand.Dispose()
        dr.Close()
        newSqlConnection.Close()
        newSqlConnection.Dispose()
      Finally
        newSqlConnection.Dispose()
      End Try

      If UnassignedPrinted = True Then
        RptText = RptText + MiniReportFormat.ExpandLineRpt(String.Empty, "==========") + vbCrLf
        RptText += MiniReportFormat.ExpandLineRpt(String.Empty, FormatCurrency(dblSumSubTotal))
        RptText += vbCr
      Else
        ' With no rows from any query, the caller gets empty text rather than a header alone.
        RptText = String.Empty
      End If

      ' At this point Sql holds only the unassigned query.
      Return New MiniReportInfo With {.Sql = Sql, .ReportText = RptText}
    Catch ex As Exception

      SettingsHelpers.ErrorLog.WriteErrorLog(ex)
      Return Nothing

    End Try

  End Function

End Class
