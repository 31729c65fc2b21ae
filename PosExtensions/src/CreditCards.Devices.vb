' Shared async helpers on CreditCards that read and write card-related records: one column of a
' transaction by its TroutD, a signature slip stored as an order note, the DCDirect device list or
' a single device, and the latest matching transaction of type 13 for a ticket. Each method opens
' its own connection or AppDBContext, so no state is shared and no call order is needed. On any
' exception each logs under its own method name and returns a fallback value rather than throwing.
Imports System.Data.SqlClient
Imports System.Data.Entity
Imports LormeTia

Partial Public Class CreditCards
    Public Shared Async Function GetOriginalCardData(txTRoutD As String, fieldName As String) As Task(Of String)
        Dim cardData As String = String.Empty
        Try
            ' Doubling every "]" keeps the caller's column name inside one bracketed identifier,
            ' while the TroutD value travels as a parameter.
            Dim cmdStr As String = $"Select [{fieldName.Replace("]", "]]")}] From CreditCardTransactions Where TroutD = @troutD"
            Dim oConn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
            oConn.Open()
            Dim oCmd As New SqlCommand(cmdStr, oConn)
            oCmd.Parameters.AddWithValue("@troutD", txTRoutD.ToString)
            Dim dr1 = Await oCmd.ExecuteReaderAsync()
            ' If several rows match, the last row read wins; with no rows the result stays empty.
            While Await dr1.ReadAsync()
                cardData = Common.DbHelpers.StringOrDefault(dr1(fieldName), String.Empty)
            End While
            oCmd.Dispose()
            dr1.Close()
            oConn.Close()
            oConn.Dispose()
            Return cardData
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "GetOriginalCardData")
            Return String.Empty
        End Try
    End Function
    Public Shared Async Function SaveSignatureSlip(orderId As Integer, signatureSlip As String) As Task(Of Boolean)
        Try
            Using db As New AppDBContext
                ' The marker prefix is prepended to the slip text, and the printer id is fixed at
                ' 1.
                db.OrderNotes.Add(New OrderNote() With {.DateTimeStamp = Microsoft.VisualBasic.DateAndTime.Now, .IsReceived = True, .Note = "---signature-slip---" & signatureSlip, .PrinterId = 1, .StoreId = String.Empty, .TicketId = orderId})
                Await db.SaveChangesAsync()
            End Using
            Return True
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "SaveSignatureSlip")
            Return False
        End Try
    End Function
    Public Shared Async Function DCDirectDevices() As Task(Of IEnumerable(Of DCDirectDevice))
        Try
            Using db As New AppDBContext
                Return Await db.DCDirectDevices.ToListAsync()
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "DCDirectDevices")
            ' Failure gives Nothing, while success with no rows gives an empty list.
            Return Nothing
        End Try
    End Function
    Public Shared Async Function DCDirectDevice(deviceId As Integer) As Task(Of DCDirectDevice)
        Try
            Using db As New AppDBContext
                Return Await db.DCDirectDevices.FirstOrDefaultAsync(Function(x) x.Id = deviceId)
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "DCDirectDevice")
            Return Nothing
        End Try
    End Function
    Public Shared Async Function AdjustByRecordNoTransaction(txReference As String, ticketId As Integer) As Task(Of CreditCardTransaction)
        Try
            Using db As New AppDBContext
                ' Voided rows are excluded, and the highest TransactionId among the matches is
                ' taken.
                Dim transaction As CreditCardTransaction = Await db.CreditCardTransactions.Where(Function(x) x.TicketId = ticketId AndAlso x.TransactionTypeId = 13 AndAlso x.Void = False AndAlso x.TxReference = txReference).OrderByDescending(Function(x) x.TransactionId).FirstOrDefaultAsync()
                If transaction IsNot Nothing Then
                    Return transaction
                End If
                ' Not found returns a transaction with TransactionId 0, while an error returns
                ' Nothing.
                Return New CreditCardTransaction() With {.TransactionId = 0}
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "AdjustByRecordNoTransaction")
            Return Nothing
        End Try
    End Function
End Class
