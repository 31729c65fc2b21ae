' Lists room charges posted to hotel rooms, joined to their tickets for the order amounts. It
' keeps unarchived room charges for the current business day, or room charges stamped in a date
' range, plus the caller's filters. The ticket's gratuity is aliased as OrderGratuityAmount so it
' stays apart from the room charge's own GratuityAmount, and only the ticket's gratuity enters the
' order total. A positive rowCount caps the rows through Top and the read loop. The list and its
' SQL are returned, or Nothing after a logged exception.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

Partial Public Class SummaryLists

  ''' <summary>
  ''' Populate Hotel Posting List
  ''' </summary>
  Public Shared Async Function HotelPostingSummaryList(isCurrentBusinessDay As Boolean,
                                                summaryDates As SummaryDates,
                                                filters As String, rowCount As Integer, vatTax As Boolean) As Task(Of HotelPostingSummaryData)
    Try
      ' local variables
      Dim sqlCmd As SqlCommand
      Dim sql As String = String.Empty

      ' data object
      Dim HotelPostingSummary As New HotelPostingSummaryData

      'search query
      sql = "Select RoomCharges.*, Tickets.*, Tickets.GratuityAmount as OrderGratuityAmount, Tickets.OrderTypeId, "
      ' The ticket columns selected by name here are also included in Tickets.*, so the reader
      ' sees them twice.
      sql &= "Tickets.Subtotal, Tickets.Tax1, Tickets.Tax2, Tickets.Tax3, Tickets.SurchargeAmount, Tickets.DeliveryCharge, Tickets.Discount "
      sql &= "From RoomCharges Inner Join Tickets On RoomCharges.TicketId = Tickets.TicketId Where "

      'choose dates 
      If isCurrentBusinessDay Then
        ' The Archived flag and the date range both apply to the room charge, not to the ticket.
        sql &= "RoomCharges.Archived = 0 "
      Else
        sql &= "RoomCharges.TimeDateStamp Between " & summaryDates.strStartDateUS & " And " & summaryDates.strEndDateUS & " "
      End If

      ' Filters follow the date condition, so they need their own leading "And".
      sql &= filters

      'number of rows returned
      If rowCount > 0 Then sql = sql.Replace("Select RoomCharges.*", "Select Top " & rowCount.ToString & " RoomCharges.*")

      ' set SQL
      HotelPostingSummary.Sql = sql

      ' connect and read
      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        sqlCmd = New SqlCommand(sql, sqlConn)
        Using sqlCmd

          Using sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
            Dim i As Integer = 0

            While Await sqlDr.ReadAsync()

              Dim hotelPostingInfo As New RoomCharge
              i += 1
              With hotelPostingInfo
                .RoomChargeId = DbHelpers.IntOrDefault(sqlDr("RoomChargeId"))
                ' TicketId appears in both tables, but the join makes the two values equal, so
                ' either column gives the same id.
                .TicketId = DbHelpers.IntOrDefault(sqlDr("TicketId"))
                .RoomNum = DbHelpers.StringOrDefault(sqlDr("RoomNum"), String.Empty)
                .Folio = DbHelpers.StringOrDefault(sqlDr("Folio"), String.Empty)
                .FolioNumber = DbHelpers.IntOrDefault(sqlDr("FolioNumber"))
                .TxAmount = DbHelpers.DoubleOrDefault(sqlDr("TxAmount"))
                ' This is the room charge's own gratuity; the order total below uses
                ' OrderGratuityAmount instead.
                .GratuityAmount = DbHelpers.DoubleOrDefault(sqlDr("GratuityAmount"))
                .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr("TimeDateStamp"), Now)
                .PMSSent = DbHelpers.StringOrDefault(sqlDr("PMSSent"))
                .PMSResponse = DbHelpers.StringOrDefault(sqlDr("PMSResponse"))
                .TerminalId = DbHelpers.IntOrDefault(sqlDr("TerminalId"))
                .UserId = DbHelpers.IntOrDefault(sqlDr("UserId"))
                .Archived = DbHelpers.BoolOrDefault(sqlDr("Archived"))
                .Void = DbHelpers.BoolOrDefault(sqlDr("Void"))
                .Subtotal = DbHelpers.DoubleOrDefault(sqlDr("Subtotal"))
                .Tax1 = DbHelpers.DoubleOrDefault(sqlDr("Tax1"))
                .Tax2 = DbHelpers.DoubleOrDefault(sqlDr("Tax2"))
                .Tax3 = DbHelpers.DoubleOrDefault(sqlDr("Tax3"))
                .TaxTotal = .Tax1 + .Tax2 + .Tax3
                .OrderGratuityAmount = DbHelpers.DoubleOrDefault(sqlDr("OrderGratuityAmount"))
                .SurchargeAmount = DbHelpers.DoubleOrDefault(sqlDr("SurchargeAmount"))
                .DeliveryCharge = DbHelpers.DoubleOrDefault(sqlDr("DeliveryCharge"))
                .Discount = DbHelpers.DoubleOrDefault(sqlDr("Discount"))
                .OrderTypeId = DbHelpers.IntOrDefault(sqlDr("OrderTypeId"))
                ' Example: Subtotal 40, taxes 3 + 0 + 0, order gratuity 6, no surcharge or
                ' delivery, discount 4 gives 42 with vatTax and 45 without it.
                If vatTax Then
                  .OrderTotal = .Subtotal + .OrderGratuityAmount + .SurchargeAmount + .DeliveryCharge - .Discount
                Else
                  .OrderTotal = .Subtotal + .TaxTotal + .OrderGratuityAmount + .SurchargeAmount + .DeliveryCharge - .Discount
                End If
              End With


              HotelPostingSummary.Data.Add(hotelPostingInfo)
              If rowCount > 0 Then
                ' rowCount 25 ends the loop after the 25th room charge is added.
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
      Return HotelPostingSummary
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Nothing marks failure to the caller.
      Return Nothing
    End Try
  End Function

End Class
