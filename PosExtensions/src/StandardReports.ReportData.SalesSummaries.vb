' Runs a caller-supplied SQL query against the configured connection and turns each result row
' into a report object, with one function per report shape. All three functions follow the same
' path. They open the connection, read the rows asynchronously, and pass each named column through
' IntOrDefault, DoubleOrDefault or StringOrDefault with a fallback value. Each object is added to
' a list. Any exception is logged and Nothing is returned instead of a list.
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Common
Imports System.Data.SqlClient

Partial Public Class StandardReports
  ''' <summary>
  ''' Returns one object per row in the order the query yields them. The sql text runs unchanged and
  ''' must return columns with exactly the names read below, because an unknown name makes the
  ''' reader indexer throw, and the Catch then discards every row read so far.
  ''' </summary>
  Public Shared Async Function SalesByOrderTypeReport(sql As String) As Task(Of IEnumerable(Of SalesByOrderTypeReportInfo))
    Try
      Dim allinfo As New List(Of SalesByOrderTypeReportInfo)

      ' The Using block disposes the connection on every exit, including the Return and any
      ' exception.
      Using thConnection As New SqlConnection(ConnectionString.ConnString)
        thConnection.Open()
        Dim myCommand As New SqlCommand(sql, thConnection)

        Dim oReader As SqlDataReader = Await myCommand.ExecuteReaderAsync
        ' Zero rows leave the loop at once and return an empty list, which is distinct from the
        ' Nothing returned on failure.
        While Await oReader.ReadAsync
          Dim t As New SalesByOrderTypeReportInfo With {
            .OrderType = StringOrDefault(oReader("OrderType"), ""),
            .CountOfTicketId = IntOrDefault(oReader("CountOfTicketId"), 0),
            .SumOfGuests = IntOrDefault(oReader("SumOfGuests"), 0),
            .SumOfSubtotal = DoubleOrDefault(oReader("SumOfSubtotal"), 0),
            .TotalTax = DoubleOrDefault(oReader("TotalTax"), 0),
            .SumOfGratuityAmount = DoubleOrDefault(oReader("SumOfGratuityAmount"), 0),
            .SumOfDiscount = DoubleOrDefault(oReader("SumOfDiscount"), 0),
            .MaxOrder = DoubleOrDefault(oReader("MaxOrder"), 0),
            .MinOrder = DoubleOrDefault(oReader("MinOrder"), 0)
          }
          allinfo.Add(t)
        End While
        myCommand.Dispose()
        ' The reader is closed before the connection, since it needs the open connection while it
        ' is in use.
        oReader.Close()
        thConnection.Close()
        thConnection.Dispose()
        Return allinfo
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' Callers must check for Nothing separately from an empty result.
      Return Nothing
    End Try
  End Function
  Public Shared Async Function SalesByPosStationReport(sql As String) As Task(Of IEnumerable(Of SalesByPosStationReportInfo))
    Try
      Dim allinfo As New List(Of SalesByPosStationReportInfo)

      Using thConnection As New SqlConnection(ConnectionString.ConnString)
        thConnection.Open()
        Dim myCommand As New SqlCommand(sql, thConnection)

        Dim oReader As SqlDataReader = Await myCommand.ExecuteReaderAsync()
        While Await oReader.ReadAsync
          ' TerminalId falls back to 1 rather than 0, so a row whose terminal value is defaulted
          ' is reported under terminal 1.
          Dim t As New SalesByPosStationReportInfo With {
            .TerminalId = IntOrDefault(oReader("TerminalId"), 1),
            .CountOfTicketId = IntOrDefault(oReader("CountOfTicketId"), 0),
            .SumOfGuests = IntOrDefault(oReader("SumOfGuests"), 0),
            .SumOfSubtotal = DoubleOrDefault(oReader("SumOfSubtotal"), 0),
            .TotalTax = DoubleOrDefault(oReader("TotalTax"), 0),
            .SumOfGratuityAmount = DoubleOrDefault(oReader("SumOfGratuityAmount"), 0),
            .SumOfDiscount = DoubleOrDefault(oReader("SumOfDiscount"), 0),
            .MaxOrder = DoubleOrDefault(oReader("MaxOrder"), 0),
            .MinOrder = DoubleOrDefault(oReader("MinOrder"), 0)
          }
          allinfo.Add(t)
        End While
        myCommand.Dispose()
        oReader.Close()
        thConnection.Close()
        thConnection.Dispose()
        Return allinfo
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      Return Nothing
    End Try
  End Function
  ''' <summary>
  ''' Same flow as the other two functions, but no grouping column is read, so each row carries only
  ''' the counts and totals.
  ''' </summary>
  Public Shared Async Function SalesSubreport(sql As String) As Task(Of IEnumerable(Of SalesSubreport))
    Try
      Dim allinfo As New List(Of SalesSubreport)

      Using thConnection As New SqlConnection(ConnectionString.ConnString)
        thConnection.Open()
        Dim myCommand As New SqlCommand(sql, thConnection)

        Dim oReader As SqlDataReader = Await myCommand.ExecuteReaderAsync()
        While Await oReader.ReadAsync
          Dim t As New SalesSubreport With {
            .CountOfTicketId = IntOrDefault(oReader("CountOfTicketId"), 0),
            .SumOfGuests = IntOrDefault(oReader("SumOfGuests"), 0),
            .SumOfSubtotal = DoubleOrDefault(oReader("SumOfSubtotal"), 0),
            .TotalTax = DoubleOrDefault(oReader("TotalTax"), 0),
            .SumOfGratuityAmount = DoubleOrDefault(oReader("SumOfGratuityAmount"), 0),
            .SumOfDiscount = DoubleOrDefault(oReader("SumOfDiscount"), 0),
            .MaxOrder = DoubleOrDefault(oReader("MaxOrder"), 0),
            .MinOrder = DoubleOrDefault(oReader("MinOrder"), 0)
          }
          allinfo.Add(t)
        End While
        myCommand.Dispose()
        oReader.Close()
        thConnection.Close()
        thConnection.Dispose()
        Return allinfo
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' Failure is logged and reported as Nothing, as in the other two functions.
      Return Nothing
    End Try
  End Function
End Class
