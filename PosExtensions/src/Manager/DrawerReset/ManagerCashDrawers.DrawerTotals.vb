' Works out the running money totals for one cash drawer on one terminal, counting only rows that
' are neither archived nor already included in a drawer reset. CashInDrawerTotal starts from the
' opening amount, adds the inflow totals and subtracts drops and payouts to get the expected cash.
' UpdateDrawerResetOverShortAmount compares that expected figure with the counted amount and
' stores the difference on the reset log. Every function logs any exception and returns 0 instead
' of throwing.
#Region "Imports"

Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog

#End Region

Namespace Manager.DrawerReset
    Partial Public Class ManagerCashDrawers
#Region "Totals"
        ''' <summary>
        ''' Adds up Amount row by row on the client for the drawer and terminal given. When no rows
        ''' match, the loop never runs and the result stays 0.
        ''' </summary>
        Private Shared Async Function ServerDepositsTotal(ByVal cashDrawerId As Integer, posStationId As Integer) As Task(Of Double)
            Try
                Dim sdTotal As Double = 0
                Dim sdSql As String
                sdSql = "SELECT Amount, UserId FROM ServerDeposits Where (((Archived) = 0) And ((DrawerReset) = 0) And "
                sdSql = sdSql & "((CashDrawerId) = " & cashDrawerId & ") And ((TerminalId) = " & posStationId.ToString & ")) "

                Dim sdConnection As New SqlConnection(ConnString(False))
                sdConnection.Open()
                Dim sdCommand As SqlCommand = New SqlCommand(sdSql, sdConnection)
                Dim dataReader As SqlDataReader = Await sdCommand.ExecuteReaderAsync()

                While Await dataReader.ReadAsync()
                    sdTotal = sdTotal + dataReader("Amount")
                End While

                sdCommand.Dispose()
                dataReader.Close()
                sdConnection.Close()
                sdConnection.Dispose()
                Return sdTotal
            Catch ex As Exception
                WriteErrorLog(ex, "ServerDepositsTotal")
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Lets SQL Server do the sum, so the reader yields a single row. SUM over no matching rows
        ''' gives NULL, which DoubleOrDefault turns into the 0 fallback.
        ''' </summary>
        Private Shared Async Function TransactionsTotal(ByVal cashDrawerId As Integer, vatTax As Boolean, posStationId As Integer) As Task(Of Double)
            Try
                Dim cashInDrawer As Double = 0
                Dim cashInDrawerSql As String = "SELECT Sum(Transactions.Amount) AS SumOfAmount From Transactions WHERE (((Transactions.Void)=0) AND ((Transactions.Archived)=0) AND "
                cashInDrawerSql = cashInDrawerSql & "((Transactions.DrawerReset)=0) AND ((Transactions.TerminalId)=" & posStationId.ToString & ") AND ((Transactions.CashDrawerId)=" & cashDrawerId & "));"

                If vatTax = True Then
                    cashInDrawerSql = cashInDrawerSql.Replace("+[Tax1]+[Tax2]+[Tax3]", String.Empty)
                End If
                Dim cidConnection As New SqlConnection(ConnString(False))
                cidConnection.Open()
                Dim cidCommand As SqlCommand = New SqlCommand(cashInDrawerSql, cidConnection)
                Dim dataReader As SqlDataReader = Await cidCommand.ExecuteReaderAsync()

                While Await dataReader.ReadAsync()
                    cashInDrawer = DbHelpers.DoubleOrDefault(dataReader("SumOfAmount"), 0)
                End While

                cidCommand.Dispose()
                dataReader.Close()
                cidConnection.Close()
                cidConnection.Dispose()
                Return cashInDrawer
            Catch ex As Exception
                WriteErrorLog(ex, "TransactionsTotal")
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Works out expected cash as start plus cash transactions, driver deposits and server
        ''' deposits, minus drops and payouts. Each part is awaited in turn. For example, 100 + 250
        ''' + 40 + 60 − 200 − 15 = 235. ServerDepositsTotal handles its own errors and returns 0, so
        ''' a failure there lowers the total and does not reach this catch.
        ''' </summary>
        Private Shared Async Function CashInDrawerTotal(ByVal cashDrawerId As Integer, posStationId As Integer, ByVal startAmount As Double) As Task(Of Double)
            Try
                Dim cashInDrawer As Double = startAmount

                cashInDrawer = cashInDrawer + Await CashTransactionsTotal(cashDrawerId, posStationId)
                cashInDrawer = cashInDrawer + Await DriverDepositsTotal(cashDrawerId, posStationId)
                cashInDrawer = cashInDrawer + Await ServerDepositsTotal(cashDrawerId, posStationId)
                cashInDrawer = cashInDrawer - Await CashDropsTotal(cashDrawerId, posStationId)
                cashInDrawer = cashInDrawer - Await DrawerPayoutsTotal(cashDrawerId, posStationId)
                Return cashInDrawer
            Catch ex As Exception
                WriteErrorLog(ex, "CashInDrawerTotal")
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Positive means the drawer is over and negative means it is short. For example, a count
        ''' of 230 against 235 expected stores −5.
        ''' </summary>
        Public Shared Async Function UpdateDrawerResetOverShortAmount(ByVal cashDrawerResetInfo As CashDrawerResetInfo, drawerResetId As Integer) As Task(Of Double)
            Try
                Dim overShortAmount As Double = cashDrawerResetInfo.DrawerCount - cashDrawerResetInfo.CashInDrawer

                ' Str always uses a period as the decimal separator, whatever the current culture,
                ' so the number stays valid in the SQL text.
                Await mAdo.SqlExecuteAsync("Update DrawerResetLog Set OverShortAmount = " & Str(overShortAmount) & " Where DrawerResetId = " & drawerResetId.ToString)
                Return overShortAmount
            Catch ex As Exception
                WriteErrorLog(ex, "UpdateDrawerResetOverShortAmount")
                ' A failed update also returns 0, which callers cannot tell apart from a drawer
                ' that balanced exactly.
                Return 0
            End Try
        End Function
#End Region
    End Class
End Namespace
