' Reads bar tab figures from the Tickets and BarTabs tables and marks a ticket settled. Each
' lookup opens its own connection from ConnString(False), appends the id to the query as text,
' reads every returned row, then closes the reader and connection. Any exception is written to the
' error log and the lookup returns 0, so callers see a failure the same way as a missing row or a
' zero value. No state is shared between calls, and GetBarTabId yields the id that
' GetOrderTotalByBarTabId and GetBarTabLimit take.
Imports System.Data.SqlClient
Imports PosExtensions.Common
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog
Partial Public Class OrderEntry
    Public Shared Async Function GetOrderTotalByBarTabId(barTabId As Integer, vatTax As Boolean) As Task(Of Double)
        Try
            Dim FloatTotal As Double = 0.0
            Dim SQL As String
            ' The total is computed per ticket row. If several tickets share one BarTabId, the
            ' loop below keeps only the last row's total rather than adding them up.
            SQL = "Select " & "(Subtotal+Tax1+Tax2+Tax3-Discount+GratuityAmount+DeliveryCharge+SurchargeAmount) " & "As BarTabTotal From Tickets Where BarTabId = " & barTabId.ToString
            ' Removing the text leaves "Subtotal+-Discount", which SQL reads as adding the negated
            ' discount. For example, Subtotal 20, taxes totalling 2 and Discount 5 give 17 here
            ' instead of 19.
            If vatTax = True Then SQL = SQL.Replace("Tax1+Tax2+Tax3", String.Empty)
            Dim cn As SqlConnection = New SqlConnection(ConnString(False))
            cn.Open()
            Dim command As SqlCommand = New SqlCommand(SQL, cn)
            Dim reader As SqlDataReader = Await command.ExecuteReaderAsync
            ' Each row overwrites the value, so the last row wins, and no rows leaves 0.0.
            While Await reader.ReadAsync
                FloatTotal = DbHelpers.DoubleOrDefault(reader("BarTabTotal"), 0.0)
            End While
            command.Dispose()
            reader.Close()
            cn.Close()
            cn.Dispose()
            Return FloatTotal
        Catch ex As Exception
            WriteErrorLog(ex, NameOf(GetOrderTotalByBarTabId))
            Return 0.0
        End Try
    End Function
    Public Shared Async Function GetBarTabId(orderId As Integer) As Task(Of Integer)
        Try
            Dim IntBarTabId As Integer = 0
            Dim SQL As String
            SQL = "SELECT BarTabId From Tickets Where TicketId = " & orderId.ToString
            Dim cn As SqlConnection = New SqlConnection(ConnString(False))
            cn.Open()
            Dim command As SqlCommand = New SqlCommand(SQL, cn)
            Dim reader As SqlDataReader = Await command.ExecuteReaderAsync
            While Await reader.ReadAsync
                ' A ticket with no tab or no matching row gives 0, which is also what an error
                ' gives.
                IntBarTabId = DbHelpers.IntOrDefault(reader("BarTabId"), 0)
            End While
            command.Dispose()
            reader.Close()
            cn.Close()
            cn.Dispose()
            Return IntBarTabId
        Catch ex As Exception
            WriteErrorLog(ex, NameOf(GetBarTabId))
            Return 0
        End Try
    End Function
    Public Shared Async Function ForceSettleOrderEntityFramework(orderId As Integer) As Task
        Try
            ' The receipt is triggered only after this update completes without throwing.
            Await mAdo.SqlExecuteAsync("Update Tickets Set Settled = 1 Where TicketId = " & orderId)
            Utilities.MiscUtilities.ExternalTriggerCustomerReceipt(orderId)
        Catch ex As Exception
            WriteErrorLog(ex, NameOf(ForceSettleOrderEntityFramework))
        End Try
    End Function
    Public Shared Async Function GetBarTabLimit(barTabId As Integer) As Task(Of Double)
        Try
            Dim FloatTotal As Double = 0.0
            Dim SQL As String
            ' The tab's limit comes from the BarTabs.Amount column, not from any ticket.
            SQL = "SELECT Amount From BarTabs Where BarTabId = " & barTabId
            Dim cn As SqlConnection = New SqlConnection(ConnString(False))
            cn.Open()
            Dim command As SqlCommand = New SqlCommand(SQL, cn)
            Dim reader As SqlDataReader = Await command.ExecuteReaderAsync
            While Await reader.ReadAsync
                FloatTotal = DbHelpers.DoubleOrDefault(reader("Amount"), 0.0)
            End While
            command.Dispose()
            reader.Close()
            cn.Close()
            cn.Dispose()
            Return FloatTotal
        Catch ex As Exception
            WriteErrorLog(ex, NameOf(GetBarTabLimit))
            Return 0.0
        End Try
    End Function
    Public Shared Async Function GetBarTabTroutD(orderId As Integer) As Task(Of Integer)
        Try
            Dim SQL = String.Empty
            ' Nothing for an Integer is 0, so the result is 0 when no row matches.
            Dim TSID As Integer = Nothing
            ' The BarTabs row is matched by its TicketId, so this takes an order id where the
            ' other tab lookups take a bar tab id.
            SQL = "Select PreAuthTransactionId From BarTabs Where TicketId = " & orderId
            Dim cn As SqlConnection = New SqlConnection(ConnString(False))
            cn.Open()
            Dim command As SqlCommand = New SqlCommand(SQL, cn)
            Dim reader As SqlDataReader = Await command.ExecuteReaderAsync
            While Await reader.ReadAsync
                TSID = DbHelpers.IntOrDefault(reader("PreAuthTransactionId"), 0)
            End While
            command.Dispose()
            reader.Close()
            cn.Close()
            cn.Dispose()
            Return TSID
        Catch ex As Exception
            WriteErrorLog(ex, NameOf(GetBarTabTroutD))
            Return 0
        End Try
    End Function
End Class
