' Lists credit card transactions joined to their tickets, bringing in the ticket's server and
' money columns for each transaction. For the current business day, the cut-off is the last
' end-of-day time from ManagerEndOfDay, so only transactions stamped strictly after it are read.
' Otherwise a date range is used; caller filters and an optional Top cap follow. Each row becomes
' a CreditCardTransaction with derived display fields: type name, swiped text, masked card number,
' user name and the CTROUTD value. The list is returned with the SQL text, or Nothing after a
' logged exception.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports PosExtensions.Manager.EndOfDay
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

Partial Public Class SummaryLists


  ''' <summary>
  ''' Populate Credit Card Transactions List
  ''' </summary>
  Public Shared Async Function CreditCardTransactionsList(ByVal isCurrentBusinessDay As Boolean,
                                                   ByVal summaryDates As SummaryDates,
                                                   ByVal filters As String,
                                                   ByVal rowCount As Integer) As Task(Of CreditCardTransactionsSummaryData)
    Try
      ' local variables
      Dim sqlCmd As SqlCommand
      Dim sql As String = ""

      ' data object
      Dim creditCardTransactionsSummary As New CreditCardTransactionsSummaryData

      'search query
      sql = "Select CreditCardTransactions.*, Tickets.UserId As ServerId, Tickets.Subtotal, Tickets.Tax1, Tickets.Tax2, Tickets.Tax3, Tickets.Discount, Tickets.GratuityAmount, "
      ' Tickets.UserId is aliased as ServerId so it stays apart from the transaction's own UserId
      ' column, which is read separately below.
      sql &= "Tickets.DeliveryCharge, Tickets.SurchargeAmount From CreditCardTransactions INNER Join "
      sql &= "Tickets On CreditCardTransactions.TicketId = Tickets.TicketId Where "

      If isCurrentBusinessDay Then
        Dim lastEndOfDayInfo = Await ManagerEndOfDay.GetLastEndOfDay()
        ' The cut-off is formatted by StandardDate, wrapped in single quotes and compared with a
        ' strict greater-than, so a transaction stamped exactly at the last end of day is left
        ' out.
        sql &= "CreditCardTransactions.TimeDateStamp >  '" & DateTimeHelpers.StandardDate(lastEndOfDayInfo.LastEndOfDayDate) & "' "
      Else
        sql &= "CreditCardTransactions.TimeDateStamp Between " & summaryDates.strStartDateUS & " And " & summaryDates.strEndDateUS & " "
      End If

      ' Filters are appended after the date condition, so any extra condition needs its own
      ' leading "And".
      sql &= filters

      'number of rows returned
      If rowCount > 0 Then sql = sql.Replace("Select CreditCardTransactions.*", "Select Top " & rowCount.ToString & " CreditCardTransactions.*")

      ' set SQL
      creditCardTransactionsSummary.Sql = sql

      ' connect and read
      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        sqlCmd = New SqlCommand(sql, sqlConn)
        Using sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
          Dim i As Integer = 0

          While Await sqlDr.ReadAsync()
            Dim creditCardTransactionInfo As New CreditCardTransaction
            i += 1
            With creditCardTransactionInfo
              .TransactionId = DbHelpers.IntOrDefault(sqlDr("TransactionId"))
              .OrderId = DbHelpers.IntOrDefault(sqlDr("TicketId"))
              .TroutD = DbHelpers.IntOrDefault(sqlDr("TroutD"))
              .TimeDateStamp = DbHelpers.DateOrDefault(sqlDr("TimeDateStamp"), Now)
              .TransactionTypeId = DbHelpers.IntOrDefault(sqlDr("TransactionTypeId"))
              ' The display name is looked up from the type id read on the line above, so the two
              ' must stay in this order.
              .TransactionTypeText = CreditCards.TransactionTypeNameFromID(.TransactionTypeId)
              .TxResult = DbHelpers.StringOrDefault(sqlDr("TxResult"))
              .TxAuthNo = DbHelpers.StringOrDefault(sqlDr("TxAuthNo"))
              .TxReference = DbHelpers.StringOrDefault(sqlDr("TxReference"))
              .TxSeqNo = DbHelpers.IntOrDefault(sqlDr("TxSeqNo"))
              ' True is passed as the second argument here, and SwipedText then shows YES or NO
              ' from the result.
              .Swiped = DbHelpers.BoolOrDefault(sqlDr("Swiped"), True)
              .SwipedText = If(.Swiped, "YES", "NO")
              .CardIssuer = DbHelpers.StringOrDefault(sqlDr("CardIssuer"), "UnK")
              .CardMember = DbHelpers.StringOrDefault(sqlDr("CardMember"), String.Empty)
              .TxAmount = DbHelpers.DoubleOrDefault(sqlDr("TxAmount"))
              .Gratuity = DbHelpers.DoubleOrDefault(sqlDr("Gratuity"))
              .Card4 = DbHelpers.IntOrDefault(sqlDr("Card4"))
              ' Only the last four digits are shown, left-padded with zeros. For example, Card4 7
              ' becomes twelve X characters followed by 0007. PadLeft does not shorten a value
              ' that has more than four digits.
              .AccountNumberText = "XXXXXXXXXXXX" & CStr(.Card4).PadLeft(4, "0"c)
              .FollowOn = DbHelpers.IntOrDefault(sqlDr("FollowOn"))
              .BarTabId = DbHelpers.IntOrDefault(sqlDr("BarTabId"))
              .Void = DbHelpers.BoolOrDefault(sqlDr("Void"))
              .Archived = DbHelpers.BoolOrDefault(sqlDr("Archived"))
              .MPAcqRefData = DbHelpers.StringOrDefault(sqlDr("MPAcqRefData"))
              .MPRecordNo = DbHelpers.StringOrDefault(sqlDr("MPRecordNo"))
              .UserId = DbHelpers.IntOrDefault(sqlDr("UserId"))
              ' A separate user-name lookup is awaited for every row while the reader is still
              ' open.
              .UserName = Await MiscUtilities.UserFirstLastInitial(.UserId)
              .Captured = DbHelpers.BoolOrDefault(sqlDr("Captured"))
              .EncStr1 = DbHelpers.StringOrDefault(sqlDr("EncStr1"))
              .EncStr2 = DbHelpers.StringOrDefault(sqlDr("EncStr2"))
              .TxLogId = DbHelpers.BoolOrDefault(sqlDr("TxLogId"))
              .CommercialCard = DbHelpers.BoolOrDefault(sqlDr("CommercialCard"))
              .CommercialCardType = DbHelpers.StringOrDefault(sqlDr("CommercialCardType"))
              .CustomerCode = DbHelpers.StringOrDefault(sqlDr("CustomerCode"))
              .XMLRequest = DbHelpers.StringOrDefault(sqlDr("XMLRequest"))
              .XMLResponse = DbHelpers.StringOrDefault(sqlDr("XMLResponse"))
              ' ParseXMLTag is called twice for the CTROUTD tag, and its result is used only when
              ' IsNumeric accepts it. A tag holding 123 gives 123, while an absent or non-numeric
              ' tag gives 0.
              .CTroutD = If((IsNumeric(CreditCardHelpers.ParseXMLTag(.XMLResponse, "CTROUTD", True))), CreditCardHelpers.ParseXMLTag(.XMLResponse, "CTROUTD", True), 0)
              ' ServerId comes from the aliased ticket column, so it can differ from the
              ' transaction's UserId read above.
              .ServerId = DbHelpers.IntOrDefault(sqlDr("ServerId"))
            End With
            creditCardTransactionsSummary.Data.Add(creditCardTransactionInfo)
            If rowCount > 0 Then
              ' A positive rowCount such as 20 stops the loop after the twentieth transaction.
              If i >= rowCount Then Exit While
            End If
          End While

          ' done, clean up
          sqlCmd.Dispose()
          sqlDr.Close()
          sqlConn.Close()
          sqlConn.Dispose()
          Return creditCardTransactionsSummary
        End Using
      End Using
    Catch ex As Exception
      WriteErrorLog(ex)
      ' Nothing marks failure; callers must check it before using Data or Sql.
      Return Nothing
    End Try
  End Function
End Class
