' Records a Datacap card response as a new CreditCardTransactions row, and voids a stored card
' transaction together with the order's matching payment rows. Saving first settles older rows of
' the same reference when the response is type 5 or 13, then normalizes the response's text fields
' and builds one Insert whose values are concatenated into the SQL. It finally returns the id from
' NewCreditCardTransactionId. Voiding reads the stored transaction, voids rows by its type, clears
' Captured on matching type 4 rows and then sets the order's status. Both paths report failure
' only through the error log and a 0 or False result.
Imports GoogleApi
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Utilities
Imports SettingsHelpers
Partial Public Class CreditCards

#Region "Save Data Cap Credit Card Transaction"
    ''' <summary>
    ''' Returns 0 when any step throws. That includes a Nothing CardMember, XMLRequest or
    ''' XMLResponse, whose Replace call fails.
    ''' </summary>
    Public Shared Async Function SaveDataCapCreditCardTransactionAndReturnId(response As DatacapResponse, posStationId As Integer) As Task(Of Integer)
        Try
            Dim sql As String = String.Empty
            Dim card4 As Integer = 0
#Region "Void Original"
            Dim datacapResponse As DatacapResponse = response
            ' For types 5 and 13 the digits come from OriginalCard4, and three updates run before
            ' the insert: void, mark Captured, copy gratuity. DC Direct responses match rows by
            ' RefNo in TxReference, others by OriginalTxAuthNo in TxAuthNo.
            If datacapResponse.ZenraRexCCTransTypeID = 5 Or datacapResponse.ZenraRexCCTransTypeID = 13 Then
                card4 = datacapResponse.OriginalCard4
                If response.IsDCDirect Then
                    sql = "Update CreditCardTransactions Set Void=1 Where (TransactionTypeId = 5 Or TransactionTypeId = 13) And TicketId = " & datacapResponse.InvoiceNo & " And TxReference = '" & If(datacapResponse.RefNo, "").Replace("'", "''") & "'"
                Else
                    sql = "Update CreditCardTransactions Set Void=1 Where (TransactionTypeId = 5 Or TransactionTypeId = 13) And TicketId = " & datacapResponse.InvoiceNo & " And TxAuthNo = '" & If(datacapResponse.OriginalTxAuthNo, "").Replace("'", "''") & "'"
                End If
                Await mAdo.SqlExecuteAsync(sql)

                'Mark Original for PostAuth
                If response.IsDCDirect Then
                    ' This update has no Void or type filter, so the rows just voided are flagged
                    ' as captured too.
                    sql = "Update CreditCardTransactions Set Captured = 1 Where TicketId = " & datacapResponse.InvoiceNo & " And TxReference = '" & If(datacapResponse.RefNo, "").Replace("'", "''") & "'"
                Else
                    sql = "Update CreditCardTransactions Set Captured = 1 Where TicketId = " & datacapResponse.InvoiceNo & " And TxAuthNo = '" & If(datacapResponse.OriginalTxAuthNo, "").Replace("'", "''") & "'"
                End If
                Await mAdo.SqlExecuteAsync(sql)

                'Update gratuity (postauth always is sent with zero gratuity value).
                If response.IsDCDirect Then
                    ' Because it runs after the void, only matching rows of types other than 5 and
                    ' 13 still have Void = 0 and take the gratuity.
                    sql = "Update CreditCardTransactions Set Gratuity = " & Microsoft.VisualBasic.Conversion.Str(response.AmountGratuity) & " Where Void = 0 And TicketId = " & response.InvoiceNo & " And TxReference = '" & If(response.RefNo, "").Replace("'", "''") & "'"
                Else
                    sql = "Update CreditCardTransactions Set Gratuity = " & Microsoft.VisualBasic.Conversion.Str(response.AmountGratuity) & " Where Void = 0 And TicketId = " & response.InvoiceNo & " And TxAuthNo = '" & If(response.OriginalTxAuthNo, "").Replace("'", "''") & "'"
                End If
                Await mAdo.SqlExecuteAsync(sql)
            Else
                ' For other types the digits come from the account number: "XXXX1234" gives 1234
                ' and "XXXX0042" gives 42, while a non-numeric tail falls back to "0000", which
                ' converts to 0.
                If Microsoft.VisualBasic.Information.IsNumeric(Microsoft.VisualBasic.Strings.Right(datacapResponse.AcctNo, 4)) Then card4 = Microsoft.VisualBasic.Strings.Right(datacapResponse.AcctNo, 4) Else card4 = "0000"
            End If
#End Region

            ' Trim and Len treat Nothing like an empty string, so a missing AcqRefData or RecordNo
            ' also gets its placeholder.
            If Microsoft.VisualBasic.Strings.Len(Microsoft.VisualBasic.Strings.Trim(datacapResponse.AcqRefData)) = 0 Then datacapResponse.AcqRefData = "Acq000"
            If Microsoft.VisualBasic.Strings.Len(Microsoft.VisualBasic.Strings.Trim(datacapResponse.RecordNo)) = 0 Then datacapResponse.RecordNo = "Rec000" 'data cap doesn't use acq data.

            ' The name goes between quotes in the insert without quote doubling, so apostrophes
            ' become backticks and "#" is dropped: "O'Neil #2" is stored as "O`Neil 2".
            datacapResponse.CardMember = datacapResponse.CardMember.Replace("'", "`")
            datacapResponse.CardMember = datacapResponse.CardMember.Replace("#", String.Empty)
            If Not Microsoft.VisualBasic.Information.IsNumeric(datacapResponse.AmountGratuity) Then datacapResponse.AmountGratuity = 0
            datacapResponse.AcqRefData = datacapResponse.AcqRefData.Replace("'", "''")
            datacapResponse.RecordNo = datacapResponse.RecordNo.Replace("'", "''")
            datacapResponse.XMLRequest = datacapResponse.XMLRequest.Replace("'", "''")
            datacapResponse.XMLResponse = datacapResponse.XMLResponse.Replace("'", "''")

            sql = "Insert Into CreditCardTransactions(TransactionTypeId, TxResult, TxAuthNo, TxReference, TxSeqNo, TroutD, TicketId, "
            sql &= " Swiped, "
            sql &= "CardIssuer, CardMember, TxAmount, Gratuity, Card4, TimeDatestamp, MPAcqRefData, MPRecordNo, UserId, BarTabId, PosStationId, XMLRequest, XMLResponse) "
            sql &= "Values ("
            ' Text values have single quotes doubled here or in the steps above, while numbers are
            ' written unquoted.
            sql &= datacapResponse.ZenraRexCCTransTypeID.ToString & ", '"
            sql &= If(datacapResponse.CmdStatus, "").Replace("'", "''") & "', '"
            sql &= If(datacapResponse.AuthCode, "").Replace("'", "''") & "', '"
            sql &= If(datacapResponse.RefNo, "").Replace("'", "''") & "', "
            sql &= 0 & ","
            ' TroutD is stored as Str(0), which is " 0" with a leading space, and TxSeqNo as 0.
            sql &= Microsoft.VisualBasic.Conversion.Str(0) & ","
            sql &= datacapResponse.InvoiceNo.ToString & ","
            ' CInt(True) is -1 in Visual Basic, so Math.Abs stores 1 for a swiped card and 0
            ' otherwise.
            sql &= Math.Abs(CInt(datacapResponse.IsSwiped)).ToString & ",'"
            sql &= If(datacapResponse.CardType, "").Replace("'", "''") & "','"
            sql &= datacapResponse.CardMember & "',"
            sql &= Microsoft.VisualBasic.Conversion.Str(datacapResponse.ZenraRexChargeAmount) & ","
            ' Str always uses a period as the decimal separator and puts a space before
            ' non-negative values, so 12.5 becomes " 12.5", which SQL reads as a number whatever
            ' the machine's culture.
            sql &= Microsoft.VisualBasic.Conversion.Str(datacapResponse.AmountGratuity) & ", " & card4.ToString & ", GetDate(),'" ' don't normalize with "N" flag.
            sql &= datacapResponse.AcqRefData & "', '"
            sql &= datacapResponse.RecordNo & "', "
            sql &= datacapResponse.OperatorID.ToString & ", "
            sql &= datacapResponse.BarTabId.ToString & ", " & posStationId.ToString & ", '"
            sql &= datacapResponse.XMLRequest.ToString & "', '"
            sql &= datacapResponse.XMLResponse.ToString & "'"
            sql &= ")"

            Await mAdo.SqlExecuteAsync(sql)

            ' The id lookup gets the same card4 value that went into the insert.
            Return Await CreditCards.NewCreditCardTransactionId(card4)

        Catch ex As Exception
            ' Updates already run before the failure stay written while 0 is returned.
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

#End Region

#Region "Void CreditCardTransaction"
    ''' <summary> Void any type of previous original credit card transaction. </summary>
    ''' <param name="creditCardTransactionId">credit card transaction Id</param>
    Public Shared Async Function VoidCreditCardTransaction(creditCardTransactionId As Integer, autoSettleFractionalBalance As Boolean, autoSettleOrdersWithNoTransactions As Boolean) As Task(Of Boolean)
        Try
            ' If the lookup yields Nothing, reading its type throws and False is returned before
            ' anything is updated.
            Dim creditCardTransaction As CreditCardTransaction = Await CreditCards.GetCreditCardTransaction(creditCardTransactionId)
            ' Pre-authorization types void by card rather than by id, so every row of this card on
            ' the order is hit except type 4 rows.
            If creditCardTransaction.TransactionTypeId = CreditCardTransTypes.PreAuthorization Or creditCardTransaction.TransactionTypeId = CreditCardTransTypes.PreAuthCapture Then
                Await CreditCards.VoidExistingPostAuths(creditCardTransaction.OrderId, creditCardTransaction.Card4)
            End If
            ' Capture, adjustment and debit rows are voided by their own id only. Any other type
            ' skips both branches but still runs the updates below.
            If creditCardTransaction.TransactionTypeId = CreditCardTransTypes.CaptureTransaction Or creditCardTransaction.TransactionTypeId = CreditCardTransTypes.Adjustment Or creditCardTransaction.TransactionTypeId = CreditCardTransTypes.DebitTransaction Then
                Await mAdo.SqlExecuteAsync("Update CreditCardTransactions Set Void = 1 Where TransactionId = " & creditCardTransaction.TransactionId.ToString)
            End If
            ' Type 2 payment rows are matched by value: a 25 charge with a 5 tip voids every type
            ' 2 row on the order with Amount 25 or GratuityAmount 5. With no tip, only the amount
            ' is compared.
            Await mAdo.SqlExecuteAsync("Update Transactions Set Void = 1 Where TransactionTypeId=2 And (Amount = " & creditCardTransaction.TxAmount.ToString & If(creditCardTransaction.Gratuity <> 0, " Or GratuityAmount=" & creditCardTransaction.Gratuity.ToString, "") & ") And TicketId = " & creditCardTransaction.OrderId.ToString)

            ' Type 4 rows with the same card and amount have Captured cleared.
            Await mAdo.SqlExecuteAsync("Update CreditCardTransactions Set Captured = 0 Where TransactionTypeId = 4 And Card4 = " & creditCardTransaction.Card4.ToString & " And TicketId = " & creditCardTransaction.OrderId.ToString & " And TxAmount= " & creditCardTransaction.TxAmount.ToString)

            Dim orderId As Integer = creditCardTransaction.OrderId
            ' The order is loaded only after every update, so SetOrderStatus works from data read
            ' once the voids are written. VatTax defaults to False.
            Dim ticket As Ticket = Await _settleScreenClasses.LoadOrderToSettle(orderId, Await MiscUtilities.GetBool("VatTax", False))
            Await MiscUtilities.SetOrderStatus(ticket, autoSettleFractionalBalance, autoSettleOrdersWithNoTransactions)
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function
#End Region

End Class
