' Reads delivery zones, a customer account balance and a user's latest ticket from SQL Server for
' the partial class _customerInfo. Each function opens its own connection from
' ConnectionString.ConnString, runs one query, maps columns through the *OrDefault helpers so
' NULLs become fixed fallbacks, and shares no state with the others. GetDeliveryZones first awaits
' _deliveries.DeliveryZonesFix before it queries. On any exception each function calls
' WriteErrorLog and returns a fallback (Nothing, 0.0 or 0) instead of throwing.
Imports Microsoft.VisualBasic.ApplicationServices
Imports PosExtensions.Common.DbHelpers
Imports SettingsHelpers
Imports LormeTia
Imports System.Data.SqlClient
Imports PosExtensions.PosExtensions
Imports System.Linq.Expressions
Imports Microsoft.VisualBasic.Strings

Partial Public Class _customerInfo

    ''' <summary>
    ''' Returns zones ordered by ButtonPosition, with disabled zones filtered out unless
    ''' includeDisabled is True; the result is Nothing after an error, so callers must check for it.
    ''' </summary>
    Public Shared Async Function GetDeliveryZones(includeDisabled As Boolean) As Task(Of IEnumerable(Of DeliveryZone))

        Try

            Await _deliveries.DeliveryZonesFix()
            Dim strSQL As String = String.Empty
            Dim drZones As SqlDataReader
            Dim lstZones As List(Of DeliveryZone) = New List(Of DeliveryZone)
            Dim strDisplay As String = String.Empty

            ' Both branches build the same text; the call-center distinction only matters later,
            ' when StoreId is read.
            If StartupParameters.IsCallCenter() = False Then
                strSQL = "Select * From DeliveryZones Where Disable = 0 Order By ButtonPosition Asc"
            Else
                strSQL = "Select * From DeliveryZones Where Disable = 0 Order By ButtonPosition Asc"
            End If

            If includeDisabled = True Then
                ' The pattern's trailing space keeps single spacing, so the query becomes "Select
                ' * From DeliveryZones Order By ButtonPosition Asc".
                strSQL = strSQL.Replace("Where Disable = 0 ", String.Empty)
            End If

            Using cn As SqlConnection = New SqlConnection(ConnectionString.ConnString)
                cn.Open()
                Dim cmd As SqlCommand = New SqlCommand(strSQL, cn)
                drZones = Await cmd.ExecuteReaderAsync

                While Await drZones.ReadAsync

                    Dim curZone As DeliveryZone = New DeliveryZone

                    curZone.DeliveryZoneId = IntOrDefault(drZones("DeliveryZoneId"), 0)
                    curZone.ButtonPosition = IntOrDefault(drZones("ButtonPosition"), 0)
                    ' A NULL name falls back to the id, so zone 7 becomes "ZONE 7"; the id must
                    ' already be set for this to work.
                    curZone.ZoneName = StringOrDefault(drZones("ZoneName"), "ZONE " & curZone.DeliveryZoneId.ToString)
                    curZone.ZoneDescription = StringOrDefault(drZones("ZoneDescription"), String.Empty)
                    curZone.ZoneCharge = DoubleOrDefault(drZones("ZoneCharge"), 0)
                    ' A NULL tax rate falls back to 5.
                    curZone.TaxRateId = ShortOrDefault(drZones("TaxRateId"), 5)
                    curZone.Disable = BoolOrDefault(drZones("Disable"), False)
                    curZone.FreeLimit = DoubleOrDefault(drZones("FreeLimit"), 0)

                    ' For example, name "Downtown" with charge 2.5 and FreeLimit 20 gives
                    ' "Downtown $2.50 ($20.00 FREE)" in a US-style locale; the suffix is added
                    ' only when FreeLimit is above zero.
                    strDisplay = curZone.ZoneName & " " & FormatCurrency(curZone.ZoneCharge)

                    If curZone.FreeLimit > 0 Then
                        strDisplay = strDisplay & " (" & FormatCurrency(curZone.FreeLimit) & " FREE)"
                    End If

                    curZone.ZoneNameDisplay = strDisplay

                    If StartupParameters.IsCallCenter() = True Then
                        ' Outside call-center mode StoreId is left unset.
                        curZone.StoreId = StringOrDefault(drZones("StoreId"), "0")
                    End If

                    lstZones.Add(curZone)

                End While

                cmd.Dispose()
                drZones.Close()
                cn.Close()
                cn.Dispose()
            End Using

            Return lstZones


        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' The balance is the sum of SaleAmount minus the sum of DepositAmount over non-void
    ''' transactions, e.g. sales 120 and deposits 45 give 75.
    ''' </summary>
    Private Shared Async Function GetCurrentCustomerAccountBalance(customerAccountId As Integer) As Task(Of Double)

        Try

            Dim strSQL As String = String.Empty
            Dim dblSaleAmount As Double = 0.0

            strSQL = "Select Sum(CustomerAccountTransactions.SaleAmount) AS SumOfSaleAmount, "
            strSQL &= "Sum(CustomerAccountTransactions.DepositAmount) AS SumOfDepositAmount From CustomerAccountTransactions "
            ' An aggregate without GROUP BY always returns one row; with no matching transactions
            ' both sums are NULL and become 0.
            strSQL &= "Where CustomerAccountTransactions.Void = 0 And CustomerAccountTransactions.CustomerAccountId = @CustomerAccountId"

            Dim drSaleAmt As SqlDataReader
            Dim dblSaleTot As Double = 0
            Dim dblDepTot As Double = 0

            Using frSaleAmt As SqlConnection = New SqlConnection(ConnectionString.ConnString)
                frSaleAmt.Open()

                Dim cmdSaleAmt As SqlCommand = New SqlCommand(strSQL, frSaleAmt)
                cmdSaleAmt.Parameters.AddWithValue("@CustomerAccountId", customerAccountId)
                drSaleAmt = Await cmdSaleAmt.ExecuteReaderAsync

                While Await drSaleAmt.ReadAsync

                    dblSaleTot = DoubleOrDefault(drSaleAmt.Item("SumOfSaleAmount"), 0)
                    dblDepTot = DoubleOrDefault(drSaleAmt.Item("SumOfDepositAmount"), 0)

                    dblSaleAmount = dblSaleTot - dblDepTot

                End While

                cmdSaleAmt.Dispose()
                drSaleAmt.Close()
                frSaleAmt.Close()
                frSaleAmt.Dispose()
            End Using

            Return dblSaleAmount

        Catch ex As Exception
            WriteErrorLog(ex)
            ' A failure returns 0.0, which callers cannot tell apart from a settled account.
            Return 0.0
        End Try

    End Function

    ''' <summary>
    ''' Returns the highest TicketId that this user created on this terminal, or 0 when there is
    ''' none or the query fails.
    ''' </summary>
    Public Shared Async Function GetNewOrderIdByUser(userId As Integer, posStationId As Integer) As Task(Of Integer)

        Try

            Dim strSQL As String = String.Empty
            Dim intTicketId As Integer = 0

            ' TOP 1 with descending order means the read loop runs at most once.
            strSQL = "Select TOP 1 TicketId From Tickets Where TerminalId = @TerminalId And  UserId = @UserId Order By TicketId Desc"

            Dim drTickId As SqlDataReader

            Using cnTickId As SqlConnection = New SqlConnection(ConnectionString.ConnString)
                cnTickId.Open()

                Dim cmdTickId As SqlCommand = New SqlCommand(strSQL, cnTickId)
                cmdTickId.Parameters.AddWithValue("@TerminalId", posStationId)
                cmdTickId.Parameters.AddWithValue("@UserId", userId)

                drTickId = Await cmdTickId.ExecuteReaderAsync

                While Await drTickId.ReadAsync

                    intTicketId = IntOrDefault(drTickId.Item("TicketId"), 0)

                End While

                cmdTickId.Dispose()
                drTickId.Close()
                cnTickId.Close()
                cnTickId.Dispose()
            End Using

            Return intTicketId

        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try

    End Function

End Class
