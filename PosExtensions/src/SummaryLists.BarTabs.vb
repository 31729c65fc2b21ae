' Builds a query joining bar tabs to their tickets, limited to unarchived tickets or to a date
' range, followed by the caller's filters. It reads each row into a BarTab and returns the list
' with the SQL text in a BarTabsSummaryData. A positive row limit is applied twice: as a Top
' clause spliced into the query and as a counter that stops the read loop. The order total is
' worked out per row, and the taxes are left out of it when vatTax is set. Any exception is
' logged, and the caller gets Nothing instead of a partial list.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

Partial Public Class SummaryLists


  ''' <summary>
  ''' Populate Bar Tabs List
  ''' </summary>
  Public Shared Async Function BarTabsSummaryList(isCurrentBusinessDay As Boolean,
                                            summaryDates As SummaryDates,
                                            filters As String,
                                            rowCount As Integer,
                                            vatTax As Boolean) As Task(Of BarTabsSummaryData)
    Try
      ' local variables
      Dim sqlCmd As SqlCommand
      Dim sql As String

      ' data object
      Dim BarTabsSummary As New BarTabsSummaryData

      ' main read
      'search query
      sql = "Select BarTabs.*, Tickets.*, Tickets.TimeDateStamp as tdStamp, Tickets.TicketId as tTicketNumber, BarTabs.BarTabId as bTabId "
      ' Both tables are selected with *, so the ticket id is also aliased as tTicketNumber to give
      ' the reader a distinct column to read below.
      sql &= "From BarTabs Inner Join Tickets On BarTabs.TicketId = Tickets.TicketId Where "

      'choose dates
      If isCurrentBusinessDay Then
        sql &= "Tickets.Archived = 0 "
      Else
        ' The start and end strings are inserted verbatim with no quotes added here, so they must
        ' already be in the form the SQL comparison expects.
        sql &= "Tickets.TimeDateStamp Between " & summaryDates.strStartDateUS & " And " & summaryDates.strEndDateUS & " "
      End If

      ' The filters follow the date condition and its trailing space directly, so any condition
      ' they add must carry its own leading connector such as "And".
      sql &= filters

      'number of rows returned
      If rowCount > 0 Then sql = sql.Replace("Select BarTabs.*", "Select Top " & rowCount.ToString & " BarTabs.*")

      ' set SQL
      BarTabsSummary.Sql = sql

      ' connect and read
      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        sqlCmd = New SqlCommand(sql, sqlConn)
        Using sqlCmd
          Using sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
            Dim i As Integer = 0
            While Await sqlDr.ReadAsync()
              Dim barTabInfo As New BarTab
              i += 1

              With barTabInfo
                .BarTabId = DbHelpers.IntOrDefault(sqlDr("BarTabId"))
                .CustomerName = DbHelpers.StringOrDefault(sqlDr("CustomerName"), "-")
                .PreAuthTransactionId = DbHelpers.IntOrDefault(sqlDr("PreAuthTransactionId"))
                ' A pre-auth transaction id of 0 marks a name-only tab, and any other value marks
                ' a pre-authorised tab.
                .BarTabTypeID = If(.PreAuthTransactionId = 0, eBarTabTypeID.NameOnly, eBarTabTypeID.PreAuth)
                .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr("TimeDateStamp"), Now)
                .TicketId = DbHelpers.IntOrDefault(sqlDr("tTicketNumber"))
                .Amount = DbHelpers.DoubleOrDefault(sqlDr("Amount"))
                .BarTabNumber = DbHelpers.IntOrDefault(sqlDr("BarTabNumber"))
                .Hide = DbHelpers.BoolOrDefault(sqlDr("Hide"))
                .UserId = DbHelpers.IntOrDefault(sqlDr("UserId"))
                .Settled = DbHelpers.BoolOrDefault(sqlDr("Settled"))
                .Subtotal = DbHelpers.DoubleOrDefault(sqlDr("Subtotal"))
                .Tax1 = DbHelpers.DoubleOrDefault(sqlDr("Tax1"))
                .Tax2 = DbHelpers.DoubleOrDefault(sqlDr("Tax2"))
                .Tax3 = DbHelpers.DoubleOrDefault(sqlDr("Tax3"))
                .TaxTotal = .Tax1 + .Tax2 + .Tax3
                .GratuityAmount = DbHelpers.DoubleOrDefault(sqlDr("GratuityAmount"))
                .SurchargeAmount = DbHelpers.DoubleOrDefault(sqlDr("SurchargeAmount"))
                .DeliveryCharge = DbHelpers.DoubleOrDefault(sqlDr("DeliveryCharge"))
                .Discount = DbHelpers.DoubleOrDefault(sqlDr("Discount"))
                ' Example: Subtotal 20, taxes 1.5 + 0.5 + 0, gratuity 3, surcharge 0, delivery 2,
                ' discount 1 gives 20 + 3 + 0 + 2 - 1 = 24 with vatTax, and 24 + 2 = 26 without
                ' it.
                If vatTax Then
                  .OrderTotal = .Subtotal + .GratuityAmount + .SurchargeAmount + .DeliveryCharge - .Discount
                Else
                  .OrderTotal = .Subtotal + .TaxTotal + .GratuityAmount + .SurchargeAmount + .DeliveryCharge - .Discount
                End If
              End With

              BarTabsSummary.Data.Add(barTabInfo)
              ' With rowCount 25 the loop ends right after the 25th tab is added; zero or a
              ' negative value reads every row.
              If rowCount > 0 Then
                If i >= rowCount Then Exit While
              End If
            End While

            ' done, clean up
            sqlCmd.Dispose()
            sqlDr.Close()
            sqlConn.Close()
            sqlConn.Dispose()
          End Using
        End Using
      End Using

      ' return the complete day schedule
      Return BarTabsSummary
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Nothing marks failure, so callers must check it before touching Data or Sql.
      Return Nothing
    End Try
  End Function

End Class
