' Records the outcome of a card transaction as a new CreditCardTransactions row and returns the
' row's generated id. For adjustments, it first rewrites earlier rows of the same ticket through
' raw SQL updates, matched on the original authorization number. Only then does it insert the new
' row through the entity context. Before the insert it normalizes the card digits, cardholder text
' and tip, and any exception ends in the log and a result of 0.
Imports Microsoft.VisualBasic

Public Class CredomaticSaveResponse
    ''' <summary>
    ''' Returns the new row's TransactionId, or 0 after logging any exception; callers cannot tell a
    ''' failure apart from an id of 0.
    ''' </summary>
    Public Shared Async Function SaveCredomatiCreditCardTransactionAndReturnId(credomaticTransaction As LormeTia.CredomaticTransaction) As Task(Of Integer)
        Try

            Dim CardNumber As Integer

            If credomaticTransaction.ZenraRexCCTransTypeID = CreditCardTransTypes.Adjustment Then

                ' An adjustment carries the original card's last four digits, so no masked account
                ' is parsed on this path.
                CardNumber = credomaticTransaction.OriginalCard4
                ' Voids earlier rows of this ticket whose TxReference holds the original auth
                ' number, but only rows of type 5 or 13. Apostrophes are doubled so the number
                ' stays one SQL string literal.
                Await mAdo.SqlExecuteAsync("Update CreditCardTransactions Set Void=1 Where (TransactionTypeId = 5 Or TransactionTypeId = 13) And TicketId = " & credomaticTransaction.orderId.ToString & " And TxReference = '" + credomaticTransaction.OriginalTxAuthNo.ToString.Replace("'", "''") + "'")
                Await mAdo.SqlExecuteAsync("Update CreditCardTransactions Set Captured = 1 Where TicketId = " & credomaticTransaction.orderId.ToString & " And TxAuthNo = '" + credomaticTransaction.OriginalTxAuthNo.ToString.Replace("'", "''") + "'")
                ' Runs after the void above, so the Void = 0 filter keeps the new tip off the rows
                ' just voided.
                Await mAdo.SqlExecuteAsync("Update CreditCardTransactions Set Gratuity = " & Str(credomaticTransaction.TipAmount) & " Where Void = 0 And TicketId = " & credomaticTransaction.orderId.ToString & " And TxAuthNo = '" + credomaticTransaction.OriginalTxAuthNo.ToString.Replace("'", "''") + "'")
            Else
                If IsNumeric(Right(credomaticTransaction.MaskedAccount, 4)) Then
                    ' Integer conversion drops leading zeros: "0042" is stored as 42.
                    CardNumber = Right(credomaticTransaction.MaskedAccount, 4)
                Else
                    ' "0000" converts to the Integer 0.
                    CardNumber = "0000"
                End If

            End If


            ' If Cardholder is Nothing, Replace throws and control goes to the Catch below, which
            ' returns 0.
            credomaticTransaction.Cardholder = credomaticTransaction.Cardholder.Replace("'", "`")
            credomaticTransaction.Cardholder = credomaticTransaction.Cardholder.Replace("#", String.Empty)
            If Len(credomaticTransaction.Cardholder) = 0 Then
                ' Falls back to the last four digits as text, for example "42".
                credomaticTransaction.Cardholder = CardNumber
            End If
            If Not (IsNumeric(credomaticTransaction.TipAmount)) Then
                credomaticTransaction.TipAmount = 0
            End If

            Using db As New LormeTia.AppDBContext()


                Dim cardTx = New LormeTia.CreditCardTransaction

                cardTx.TransactionTypeId = credomaticTransaction.ZenraRexCCTransTypeID
                ' UniqueTransID fills TxResult, TxAuthNo, MPAcqRefData and MPRecordNo. Adjustments
                ' search TxAuthNo for their OriginalTxAuthNo, so a later adjustment must quote
                ' this value to reach this row.
                cardTx.TxResult = credomaticTransaction.UniqueTransID

                cardTx.TxAuthNo = credomaticTransaction.UniqueTransID
                ' Holds the original auth number, the same value the void update above compares
                ' TxReference with.
                cardTx.TxReference = credomaticTransaction.OriginalTxAuthNo
                cardTx.TxSeqNo = 0
                cardTx.TroutD = 0
                cardTx.TicketId = credomaticTransaction.orderId
                cardTx.Swiped = True
                cardTx.Void = False
                cardTx.FollowOn = 0
                cardTx.Archived = False
                ' The new row starts captured and not voided, whatever the adjustment updates did
                ' to older rows.
                cardTx.Captured = True
                cardTx.CardIssuer = credomaticTransaction.CardType
                cardTx.CardMember = credomaticTransaction.Cardholder
                cardTx.TxAmount = credomaticTransaction.ZenraRexChargeAmount
                cardTx.Gratuity = credomaticTransaction.TipAmount

                cardTx.Card4 = CardNumber
                cardTx.TimeDateStamp = Now

                cardTx.MPAcqRefData = credomaticTransaction.UniqueTransID
                cardTx.MPRecordNo = credomaticTransaction.UniqueTransID

                cardTx.UserId = credomaticTransaction.CashierId
                cardTx.BarTabId = credomaticTransaction.BarTabId
                cardTx.PosStationId = credomaticTransaction.PosStationId
                cardTx.XMLRequest = "-"
                cardTx.XMLResponse = credomaticTransaction.ResponseXML
                db.CreditCardTransactions.Add(cardTx)
                Await db.SaveChangesAsync()
                ' SaveChangesAsync fills in the key the database generates.
                Return cardTx.TransactionId
            End Using

        Catch ex As Exception
            ' The handler does not undo the adjustment updates that already ran, so a failed
            ' insert can leave older rows voided with no new row saved.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

End Class
