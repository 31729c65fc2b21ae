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
      sql &= "Tickets.DeliveryCharge, Tickets.SurchargeAmount From CreditCardTransactions INNER Join "
      sql &= "Tickets On CreditCardTransactions.TicketId = Tickets.TicketId Where "

      If isCurrentBusinessDay Then
        Dim lastEndOfDayInfo = Await ManagerEndOfDay.GetLastEndOfDay()
        sql &= "CreditCardTransactions.TimeDateStamp >  '" & DateTimeHelpers.StandardDate(lastEndOfDayInfo.LastEndOfDayDate) & "' "
      Else
        sql &= "CreditCardTransactions.TimeDateStamp Between " & summaryDates.strStartDateUS & " And " & summaryDates.strEndDateUS & " "
      End If

      sql &= filters

      'number of rows returned
      If rowCount > 0 Then sql.Replace("* ", "Top " & rowCount.ToString & " * ")

      ' set SQL
      creditCardTransactionsSummary.Sql = sql

      ' connect and read
      Dim sqlConn As New SqlConnection(ConnString())
      sqlConn.Open()

      sqlCmd = New SqlCommand(sql, sqlConn)
      Dim sqlDr As SqlDataReader = Await sqlCmd.ExecuteReaderAsync()
      Dim i As Integer = 0

      While Await sqlDr.ReadAsync()
        Dim creditCardTransactionInfo As New CreditCardTransaction
        i += 1
        With creditCardTransactionInfo
          .TransactionId = DbHelpers.IsIntNullOrEmpty(sqlDr("TransactionId"))
          .OrderId = DbHelpers.IsIntNullOrEmpty(sqlDr("TicketId"))
          .TroutD = DbHelpers.IsIntNullOrEmpty(sqlDr("TroutD"))
          .TimeDateStamp = DbHelpers.IsDateNullOrEmpty(sqlDr("TimeDateStamp"), Now)
          .TransactionTypeId = DbHelpers.IsIntNullOrEmpty(sqlDr("TransactionTypeId"))
          .TransactionTypeText = CreditCards.TransactionTypeNameFromID(.TransactionTypeId)
          .TxResult = DbHelpers.IsStringNullOrEmpty(sqlDr("TxResult"))
          .TxAuthNo = DbHelpers.IsStringNullOrEmpty(sqlDr("TxAuthNo"))
          .TxReference = DbHelpers.IsStringNullOrEmpty(sqlDr("TxReference"))
          .TxSeqNo = DbHelpers.IsIntNullOrEmpty(sqlDr("TxSeqNo"))
          .Swiped = DbHelpers.IsBoolNullOrEmpty(sqlDr("Swiped"), True)
          .SwipedText = If(.Swiped, "YES", "NO")
          .CardIssuer = DbHelpers.IsStringNullOrEmpty(sqlDr("CardIssuer"), "UnK")
          .CardMember = DbHelpers.IsStringNullOrEmpty(sqlDr("CardMember"), String.Empty)
          .TxAmount = DbHelpers.IsDoubleNullOrEmpty(sqlDr("TxAmount"))
          .Gratuity = DbHelpers.IsDoubleNullOrEmpty(sqlDr("Gratuity"))
          .Card4 = DbHelpers.IsIntNullOrEmpty(sqlDr("Card4"))
          .AccountNumberText = "XXXXXXXXXXXX" & .Card4
          .FollowOn = DbHelpers.IsIntNullOrEmpty(sqlDr("FollowOn"))
          .BarTabId = DbHelpers.IsIntNullOrEmpty(sqlDr("BarTabId"))
          .Void = DbHelpers.IsBoolNullOrEmpty(sqlDr("Void"))
          .Archived = DbHelpers.IsBoolNullOrEmpty(sqlDr("Archived"))
          .MPAcqRefData = DbHelpers.IsStringNullOrEmpty(sqlDr("MPAcqRefData"))
          .MPRecordNo = DbHelpers.IsStringNullOrEmpty(sqlDr("MPRecordNo"))
          .UserId = DbHelpers.IsIntNullOrEmpty(sqlDr("UserId"))
          .UserName = Await MiscUtilities.UserFirstLastInitial(.UserId)
          .Captured = DbHelpers.IsBoolNullOrEmpty(sqlDr("Captured"))
          .EncStr1 = DbHelpers.IsStringNullOrEmpty(sqlDr("EncStr1"))
          .EncStr2 = DbHelpers.IsStringNullOrEmpty(sqlDr("EncStr2"))
          .TxLogId = DbHelpers.IsBoolNullOrEmpty(sqlDr("TxLogId"))
          .CommercialCard = DbHelpers.IsBoolNullOrEmpty(sqlDr("CommercialCard"))
          .CommercialCardType = DbHelpers.IsStringNullOrEmpty(sqlDr("CommercialCardType"))
          .CustomerCode = DbHelpers.IsStringNullOrEmpty(sqlDr("CustomerCode"))
          .XMLRequest = DbHelpers.IsStringNullOrEmpty(sqlDr("XMLRequest"))
          .XMLResponse = DbHelpers.IsStringNullOrEmpty(sqlDr("XMLResponse"))
          .CTroutD = If((IsNumeric(CreditCardHelpers.ParseXMLTag(.XMLResponse, "CTROUTD", True))), CreditCardHelpers.ParseXMLTag(.XMLResponse, "CTROUTD", True), 0)
          .ServerId = DbHelpers.IsIntNullOrEmpty(sqlDr("ServerId"))
        End With
        creditCardTransactionsSummary.Data.Add(creditCardTransactionInfo)
        If rowCount > 0 Then
          If i >= rowCount Then Exit While
        End If
      End While

      ' done, clean up
      sqlCmd.Dispose()
      sqlDr.Close()
      sqlConn.Close()
      sqlConn.Dispose()
      Return creditCardTransactionsSummary
    Catch ex As Exception
      WriteErrorLog(ex)
      Return Nothing
    End Try
  End Function
End Class
