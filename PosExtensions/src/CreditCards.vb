' Formats and loads credit card transaction records for a point-of-sale layer. PadSpacesRowHeader
' computes padding for fixed-width row headers. TransactionTypeNameFromID maps numeric type ids to
' labels, and GetCreditCardTransaction uses it to fill TransactionTypeText while reading a
' transaction with ADO.NET. GetCreditCardTransactions instead queries through an Entity Framework
' context, either by transaction id or by order. Every method catches exceptions, logs them
' through ErrorLog.WriteErrorLog and returns a fallback value instead of throwing.
Imports System.Data.Entity
Imports LormeTia
Imports GoogleApi.Entities.Search.Video.Common
Imports GoogleApi.Entities.Translate.Request
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic
Imports PosExtensions.CardKnoxEntities
Imports PosExtensions.Common.DbHelpers
Imports PosExtensions.CreditCardEnums
Imports PosExtensions.Utilities
Imports SettingsHelpers

Partial Public Class CreditCards
       ''' <summary>
       ''' Returns only the padding, not the text plus padding: for "Total" (length 5) and Spaces 8
       ''' it returns three spaces. On an exception it returns the original text.
       ''' </summary>
       Public Shared Function PadSpacesRowHeader(ByVal RowHeaderText As String, ByVal Spaces As Integer) As String
           Try
               Dim retVal As String = String.Empty
               Dim i As Integer = 0
               ' The test means length is at most Spaces, so a length equal to Spaces runs no
               ' iterations and yields an empty string, as does a longer text through the Else
               ' branch; Len of Nothing is 0, so a null header gets Spaces spaces.
               If Len(RowHeaderText) < (Spaces + 1) Then
                   For i = 1 To Spaces - Len(RowHeaderText)
                       retVal += " "
                   Next
               Else
                   Return String.Empty
               End If
               retVal = retVal
               Return retVal
           Catch ex As Exception
               ErrorLog.WriteErrorLog(ex, "PadSpacesRowHeader", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\CreditCards\CreditCards.vb", 447)
               Return RowHeaderText
           End Try
       End Function
#Region "TxHistory"
       ''' <summary>
       ''' The ids are not contiguous (13 is ADJUST, 41 is DEBIT), and any unlisted id gives an
       ''' empty label rather than an error.
       ''' </summary>
       Public Shared Function TransactionTypeNameFromID(ByVal TransactionTypeId As Integer) As String
           Try
               Select Case TransactionTypeId
                   Case 1
                       Return "SALE"
                   Case 2
                       Return "REFUND"
                   Case 13
                       Return "ADJUST"
                   Case 4
                       Return "PREAUTH"
                   Case 5
                       Return "POST_AUTH"
                   Case 15
                       Return "ZERO_AUTH"
                   Case 41
                       Return "DEBIT"
                   Case Else
                       Return String.Empty
               End Select
           Catch ex As Exception
               ErrorLog.WriteErrorLog(ex, "TransactionTypeNameFromID", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\CreditCards\CreditCards.vb", 604)
               Return String.Empty
           End Try
       End Function
	''' <summary>
	''' Each matching row overwrites the same object, so with several rows the last one read wins.
	''' With no rows it returns a new object holding property defaults; Nothing comes back only
	''' after an exception.
	''' </summary>
	Public Shared Async Function GetCreditCardTransaction(ByVal transactionId As Integer) As Task(Of CreditCardTransaction)
		Try
			Dim CC As New CreditCardTransaction
			Dim CmdString As String = "Select * From CreditCardTransactions Where TransactionId = @TransactionId"
			Using hCon As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
				hCon.Open()
	               Dim cmd As New System.Data.SqlClient.SqlCommand(CmdString, hCon)
				' The id is bound as a parameter rather than concatenated into the SQL text.
				cmd.Parameters.AddWithValue("@TransactionId", transactionId)
				Dim mDa = Await cmd.ExecuteReaderAsync
				Do While Await mDa.ReadAsync
					With CC
						.TransactionId = IntOrDefault(mDa("TransactionId"), 0)
						' OrderId comes from the TicketId column, the same column
						' GetCreditCardTransactions filters on when given an order id.
						.OrderId = IntOrDefault(mDa("TicketId"), 0)
						.TroutD = IntOrDefault(mDa("TroutD"), 0)
						.CTroutD = IntOrDefault(mDa("CTroutD"), 0)
						' A null timestamp falls back to the current time, so a stored record can
						' appear dated to the moment it was read.
						.TimeDateStamp = DateOrDefault(mDa("TimeDateStamp"), Now())
						.TransactionTypeId = IntOrDefault(mDa("TransactionTypeId"), 0)
						.TransactionTypeText = TransactionTypeNameFromID(.TransactionTypeId)
						.TxResult = StringOrDefault(mDa("TxResult"), String.Empty)
						.TxAuthNo = StringOrDefault(mDa("TxAuthNo"), String.Empty)
						.TxReference = StringOrDefault(mDa("TxReference"), String.Empty)
						.TxSeqNo = IntOrDefault(mDa("TxSeqNo"), 0)
						' A missing Swiped value counts as swiped, and SwipedText on the next line
						' is derived from the result.
						.Swiped = BoolOrDefault(mDa("Swiped"), True)
						.SwipedText = If(.Swiped, "YES", "NO")
						.CardIssuer = StringOrDefault(mDa("CardIssuer"), "UnK")
						.CardMember = StringOrDefault(mDa("CardMember"), String.Empty)
						.TxAmount = DoubleOrDefault(mDa("TxAmount"), 0.00)
						.Gratuity = DoubleOrDefault(mDa("Gratuity"), 0.00)
						.Card4 = IntOrDefault(mDa("Card4"), "0000")
						' Masks the card number as twelve X characters followed by the value in
						' Card4, padded with leading zeros to four digits.
						.AccountNumberText = "XXXXXXXXXXXX" & CStr(.Card4).PadLeft(4, "0"c)
						.FollowOn = IntOrDefault(mDa("FollowOn"), 0)
						.BarTabId = IntOrDefault(mDa("BarTabId"), 0)
						.Void = BoolOrDefault(mDa("Void"), False)
						.Archived = BoolOrDefault(mDa("Archived"), False)
						.MPAcqRefData = StringOrDefault(mDa("MPAcqRefData"), String.Empty)
						.MPRecordNo = StringOrDefault(mDa("MPRecordNo"), String.Empty)
						.UserId = IntOrDefault(mDa("UserId"), 0)
						' This awaits a user-name lookup per row while the reader is still open.
						.UserName = Await MiscUtilities.UserFirstLastInitial(.UserId)
						.Captured = BoolOrDefault(mDa("Captured"), False)
						.EncStr1 = StringOrDefault(mDa("EncStr1"), String.Empty)
						.EncStr2 = StringOrDefault(mDa("EncStr2"), String.Empty)
						.TxLogId = BoolOrDefault(mDa("TxLogId"), False)
						.CommercialCard = BoolOrDefault(mDa("CommercialCard"), False)
						.CommercialCardType = StringOrDefault(mDa("CommercialCardType"), String.Empty)
						.CustomerCode = StringOrDefault(mDa("CustomerCode"), String.Empty)
						.XMLRequest = StringOrDefault(mDa("XMLRequest"), String.Empty)
						.XMLResponse = StringOrDefault(mDa("XMLResponse"), String.Empty)
					End With
				Loop
				' These close the command, reader and connection explicitly; the Using block also
				' disposes the connection when it ends.
				cmd.Dispose()
				mDa.Close()
				hCon.Close()
				hCon.Dispose()
				Return CC
			End Using
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex, "GetCreditCardTransaction", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\CreditCards\CreditCards.vb", 344)
			Return Nothing
		End Try
	End Function
#End Region
#Region "EntityFunctions"
       ''' <summary>
       ''' A positive transactionId takes precedence and orderId is then ignored. For example, (7,
       ''' 0) returns order 7's non-void rows with the highest TransactionId first, while (7, 42)
       ''' returns only transaction 42. Callers must tell Nothing (an error) apart from an empty
       ''' list.
       ''' </summary>
       Public Shared Async Function GetCreditCardTransactions(ByVal orderId As Integer, ByVal transactionId As Integer) As Task(Of IEnumerable(Of CreditCardTransaction))
           Try
               ' ToListAsync runs each query inside this block, so the results are materialized
               ' before the context is disposed.
               Using db As New AppDBContext
                   If transactionId > 0 Then
                       Return Await (db.CreditCardTransactions.Where(Function(x) x.TransactionId = transactionId)).ToListAsync
                   End If
                   Dim Res2 = Await (db.CreditCardTransactions.Where(
                                   Function(x) x.TicketId = orderId AndAlso x.Void = 0)).OrderByDescending(Function(x) x.TransactionId).ToListAsync
                   Return Res2
               End Using
           Catch ex As Exception
               ErrorLog.WriteErrorLog(ex, "GetCreditCardTransactions", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\CreditCards\CreditCards.vb", 360)
               Return Nothing
           End Try
       End Function
#End Region

   End Class
