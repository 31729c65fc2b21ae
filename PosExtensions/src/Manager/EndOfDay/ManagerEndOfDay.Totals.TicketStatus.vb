' Computes end-of-day figures from the Tickets and CreditCardTransactions tables: the amount on
' open tickets, the number of settled tickets and the number of still-open type-4 card
' transactions, and archives type-4 rows that mPreAuths reports closed. Each function opens its
' own connection from ConnectionString.ConnString(False), runs one query and walks it with a
' SqlDataReader. The only shared state they touch is mPreAuths and mAdo. Exceptions are written to
' ErrorLog and turned into zero or nothing, so a caller sees a failure the same as an empty
' result.
Imports System.Data.SqlClient
Imports PosExtensions.Common
Imports SettingsHelpers

Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay

#Region "End Of Day Open Tickets Total"

  ''' <summary>
  ''' Sums the amounts on tickets that are neither settled nor void, and the flags drop columns from
  ''' that sum. Example: Subtotal 10, Tax1 1 and GratuityAmount 2 give 13, or 11 without gratuities,
  ''' or 12 when vatTax is set.
  ''' </summary>
  Private Shared Async Function EndOfDayOpenTicketsTotal(vatTax As Boolean, endOfDayIncludeScheduledOrders As Boolean,
                                                         includeGratuities As Boolean) As Task(Of Double)
    Try
      Dim returnVal As Double = 0.0
      Dim strSql As String = "SELECT Sum([Subtotal]+[Tax1]+[Tax2]+[Tax3]-[Discount]+[DeliveryCharge]+[SurchargeAmount]+[GratuityAmount]) AS SumOfOpenTickets "

      strSql &= "FROM Tickets WHERE (Settled=0) AND (Void=0) And (DelayOrder=0)"

      If Not endOfDayIncludeScheduledOrders Then
        strSql &=
          " And (Tickets.DelayOrder=0 Or (Tickets.DelayOrder<>0 And Tickets.Settled<>0)) "
      End If

      ' These replacements match the exact text of the SELECT, so any edit to the column list must
      ' keep "+[GratuityAmount]" and "+[Tax1]+[Tax2]+[Tax3]" verbatim.
      If Not includeGratuities Then
        strSql = strSql.Replace("+[GratuityAmount]", String.Empty)
      End If

      If vatTax Then
        strSql = strSql.Replace("+[Tax1]+[Tax2]+[Tax3]", String.Empty)
      End If

      Using sqlConnection As New SqlConnection(ConnectionString.ConnString(False))
        sqlConnection.Open()

        Dim cmd As New SqlCommand(strSql, sqlConnection)
        Dim count As SqlDataReader = Await cmd.ExecuteReaderAsync

        While Await count.ReadAsync
          ' SUM over no rows yields NULL, which DoubleOrDefault turns into 0.0.
          returnVal = DbHelpers.DoubleOrDefault(count!SumOfOpenTickets, 0.0)
        End While

        cmd.Dispose()
        count.Close()
        sqlConnection.Close()
        sqlConnection.Dispose()
      End Using

      Return returnVal
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      Return 0.0
    End Try
  End Function

  ''' <summary>
  ''' Sets Archived to -1 on each unarchived type-4 row whose TransactionId PreAuthClosed reports as
  ''' closed, including voided rows.
  ''' </summary>
  Private Shared Async Function EndOfDayPreAuth() As Task
    Try
      Dim strSql As String = "Select TroutD, TransactionId From CreditCardTransactions Where (Archived = 0) And (TransactionTypeId = 4)"

      Using sqlConnection As New SqlConnection(ConnectionString.ConnString(False))
        sqlConnection.Open()

        Dim cmd As New SqlCommand(strSql, sqlConnection)
        Dim auths As SqlDataReader = Await cmd.ExecuteReaderAsync

        While Await auths.ReadAsync
          ' Each row costs one awaited PreAuthClosed call, and the update runs while the reader is
          ' still open.
          If Await mPreAuths.PreAuthClosed(auths!TransactionId) Then
            strSql = "Update CreditCardTransactions Set Archived = -1 Where TroutD = " & CInt(auths!TroutD)

            Await mAdo.SqlExecuteAsync(strSql)
          End If
        End While

        cmd.Dispose()
        auths.Close()
        sqlConnection.Close()
        sqlConnection.Dispose()
      End Using
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Function

  ''' <summary>
  ''' Counts unarchived, non-void type-4 rows that PreAuthClosed reports as still open, so rows
  ''' archived by EndOfDayPreAuth are not counted.
  ''' </summary>
  Private Shared Async Function EndOfDayPreAuthCount() As Task(Of Integer)
    Try
      Dim returnValue As Integer = 0
      Dim strSql As String = "Select TroutD, TransactionId From CreditCardTransactions Where (Archived = 0) And (TransactionTypeId = 4) And (Void = 0)"

      Dim sqlConnection As New SqlConnection(ConnectionString.ConnString(False))
      sqlConnection.Open()

      Dim cmd As New SqlCommand(strSql, sqlConnection)
      Dim auths As SqlDataReader = Await cmd.ExecuteReaderAsync

      While Await auths.ReadAsync
        If Not Await mPreAuths.PreAuthClosed(auths!TransactionId) Then returnValue += 1
      End While

      cmd.Dispose()
      auths.Close()
      sqlConnection.Close()
      sqlConnection.Dispose()

      Return returnValue
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      Return 0
    End Try
  End Function

  ''' <summary>
  ''' COUNT always returns one row, holding 0 when no settled, non-void, unarchived ticket exists.
  ''' </summary>
  Private Shared Async Function EndOfDaySettledOrdersCount() As Task(Of Integer)
    Try
      Dim strSql As String = String.Empty
      Dim returnValue As Integer = 0

      strSql =
        "Select Count(Tickets.TicketId) AS CountOfTicketId FROM Tickets Where (Tickets.Archived=0) AND (Tickets.Settled<>0) AND (Tickets.Void=0)"

      Using sqlConnection As New SqlConnection(ConnectionString.ConnString(False))
        sqlConnection.Open()

        Dim cmd As New SqlCommand(strSql, sqlConnection)
        Dim count As SqlDataReader = Await cmd.ExecuteReaderAsync

        While Await count.ReadAsync
          ' The reader finds CountOfTicketid despite the differing case, because a failed
          ' exact-case lookup falls back to a case-insensitive one.
          returnValue = DbHelpers.IntOrDefault(count!CountOfTicketid, 0)
        End While

        cmd.Dispose()
        count.Close()
        sqlConnection.Close()
        sqlConnection.Dispose()
      End Using

      Return returnValue
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
      Return 0
    End Try
  End Function

#End Region

End Class
End Namespace
