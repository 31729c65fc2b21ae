' Computes an order's total by adding the non-void Transactions amounts (cash discount included)
' to the amounts of its uncaptured type-4 credit card rows that mPreAuths does not report closed.
' The two queries run one after another, each on its own connection, and any exception is logged
' and yields 0.
Imports System.Data.SqlClient
Imports PosExtensions.Common
Imports SettingsHelpers


Public Class SettleScreen


  'Full Order Total
  Public Shared Async Function OrderTransactionsTotal(orderId As Integer) As Task(Of Double)

    Try

      Dim sSql As String = String.Empty

      Dim dAmt As Double = 0

      '=======================================
      'Get Paid Out transactions
      '=======================================
      Dim dPaidOuts As Double = 0.0

      ' SUM returns a single row, holding NULL when nothing matches, so the null check below
      ' yields 0; rows of 10+0.5 and 20+0 give 30.5.
      sSql = "Select Sum([Amount]+[CashDiscount]) AS SumAmount From Transactions Where Transactions.Void = 0 And Transactions.TicketId = " & orderId

      Using sqlConn As New SqlConnection(ConnString())
        sqlConn.Open()

        Using sqlComm As New SqlCommand(sSql, sqlConn)

          Using sqlDR As SqlDataReader = Await sqlComm.ExecuteReaderAsync()

            If sqlDR.HasRows Then
              Do While Await sqlDR.ReadAsync()
                If Not IsDBNullStd(sqlDR.Item("SumAmount")) Then
                  dPaidOuts = sqlDR.Item("SumAmount")
                Else
                  dPaidOuts = 0.0
                End If
              Loop
            Else
              dPaidOuts = 0.0
            End If 'sqlDR.HasRows


          End Using 'sqlDR

        End Using 'sqlComm

        sqlConn.Close()
      End Using 'sqlConn

      '=======================================
      'Get open Pre-Authorization transactions
      '=======================================
      Dim dPreAuths = 0.0

      sSql = "Select TransactionId, TroutD, TxAmount From CreditCardTransactions Where TicketId = " & orderId &
             " And Void = 0" &
             " And TransactionTypeId = 4" &
             " And Captured = 0"

      Using cn As New SqlClient.SqlConnection(ConnString())
        cn.Open()

        Using comm As New SqlCommand(sSql, cn)

          Using dr = Await comm.ExecuteReaderAsync()

            While Await dr.ReadAsync()

              ' Each open row is checked separately while the reader stays open, so this amount
              ' cannot be summed in SQL.
              If Not Await mPreAuths.PreAuthClosed(CType(dr.Item("TransactionId"), Integer)) Then
                dPreAuths += dr.Item("TxAmount")
              End If

            End While

          End Using

        End Using

        cn.Close()
      End Using

      ' dAmt starts at 0, so the result is the plain sum, e.g. 30.5 + 15 = 45.5.
      dAmt += dPaidOuts + dPreAuths
      Return dAmt

    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      ' A failure returns the same value as a genuinely empty order.
      Return 0
    End Try

  End Function


End Class
