' Loads Transactions rows as Transaction objects, either every transaction of one ticket or a
' filtered list. A non-zero orderId replaces the query with a lookup on that TicketId; otherwise
' rows are chosen by Archived <> 1 or by a date range, plus the filters and an optional Top cap. A
' failure while filling one row is logged and that row is skipped, without ending the read. Any
' other exception is logged, and Nothing is returned.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

Partial Public Class SummaryLists

  ''' <summary>
  ''' Populate Posting Transactions Summary List
  ''' </summary>
  Public Shared Async Function TransactionsList(ByVal isCurrentBusinessDay As Boolean,
                                          ByVal summaryDates As SummaryDates,
                                          ByVal vatTax As Boolean,
                                          ByVal roundFactor As Double,
                                          ByVal filters As String, ByVal rowCount As Integer, ByVal orderId As Integer) As Task(Of TransactionsSummaryData)
    Try
      ' local variables
      Dim sqlCmd As SqlCommand
      Dim sql As String = String.Empty

      ' data object
      Dim TransactionsSummary As New TransactionsSummaryData

      ' A zero orderId means list mode; any other value fetches the payments of that ticket.
      If orderId = 0 Then
        'search query
        sql = "Select * From Transactions Where "

        'choose dates 
        If isCurrentBusinessDay Then
          ' The current day uses Archived <> 1 here.
          sql &= "Archived <> 1 "
        Else
          sql &= "TimeDateStamp Between " & summaryDates.strStartDateUS & " And " & summaryDates.strEndDateUS & " "
        End If

        sql &= filters

        'number of rows returned
        If rowCount > 0 Then sql = sql.Replace("* ", "Top " & rowCount.ToString & " * ")
      Else
        ' For example, orderId 42 gives "Select * From Transactions Where TicketId = 42". filters
        ' and the Top clause are not used in this mode.
        sql = "Select * From Transactions Where TicketId = " & orderId
      End If

      ' set SQL
      TransactionsSummary.Sql = sql

      ' connect and read
      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        sqlCmd = New SqlCommand(sql, sqlConn)
        ' This reader is not in a Using block; it is closed explicitly after the loop.
        Dim sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
        Dim i As Integer = 0

        While Await sqlDr.ReadAsync()

          Dim transactionInfo As New Transaction
          i += 1

          With transactionInfo
            ' A field read that throws is logged, and Continue While moves to the next row before
            ' Add and the row-limit check run.
            Try
              .TransactionId = DbHelpers.IntOrDefault(sqlDr("TransactionId"))
              .TransactionTypeId = DbHelpers.IntOrDefault(sqlDr("TransactionTypeId"))
              .TicketId = DbHelpers.IntOrDefault(sqlDr("TicketId"))
              .UserId = DbHelpers.IntOrDefault(sqlDr("UserId"))
              .TerminalId = DbHelpers.IntOrDefault(sqlDr("TerminalId"))
              .CashDrawerId = DbHelpers.IntOrDefault(sqlDr("CashDrawerId"))
              .Amount = DbHelpers.DoubleOrDefault(sqlDr("Amount"))
              .GratuityAmount = DbHelpers.DoubleOrDefault(sqlDr("GratuityAmount"))
              .AmountTendered = DbHelpers.DoubleOrDefault(sqlDr("AmountTendered"))
              .Void = DbHelpers.BoolOrDefault(sqlDr("Void"))
              .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr("TimeDateStamp"), Now)
              .BankCheckNumber = DbHelpers.IntOrDefault(sqlDr("BankCheckNumber"))
              .Archived = DbHelpers.BoolOrDefault(sqlDr("Archived"))
              .DrawerReset = DbHelpers.BoolOrDefault(sqlDr("DrawerReset"))
              .ExtAuthCode = DbHelpers.IntOrDefault(sqlDr("ExtAuthCode"))
              ' ExtendedInfo passes 0 as the second argument, unlike the other string reads.
              .ExtendedInfo = DbHelpers.StringOrDefault(sqlDr("ExtendedInfo"), 0)
              .DrawerResetId = DbHelpers.IntOrDefault(sqlDr("DrawerResetId"))

            Catch ex As Exception
              WriteErrorLog(ex)
              ' The skipped row has already been counted in i. With Top limiting the read to
              ' rowCount rows, one failed row out of 10 leaves 9 in the list.
              Continue While
            End Try


          End With

          TransactionsSummary.Data.Add(transactionInfo)
          If rowCount > 0 Then
            ' The counter stops the loop once rowCount rows have been read and the last of them
            ' added.
            If i >= rowCount Then Exit While
          End If
        End While

        ' done, clean up
        sqlCmd.Dispose()
        sqlDr.Close()
        sqlConn.Close()
        sqlConn.Dispose()

        ' return the complete day schedule
        Return TransactionsSummary
      End Using
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Nothing marks failure to the caller.
      Return Nothing
    End Try
  End Function

End Class
