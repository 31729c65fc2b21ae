' Refunded orders are voided here, and refund reasons are loaded for display. RefundVoidOrder
' first calls RefundVoidReasonId, which looks up the void reason id kept in a numeric setting, or
' creates a "REFUND" void reason and saves its id there. It then marks the ticket as settled and
' voided with that reason, the refund and the voiding user. UpdateRefundOrderId links a refund row
' back to its ticket. Every method logs its errors and returns 0, False or Nothing instead of
' throwing.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports SettingsHelpers

Partial Public Class OrderEntry
    Public Shared Async Function RefundVoidReasonId() As Task(Of Integer)
        Try
            ' The stored id defaults to 0 when the setting is missing, so a zero or stale id
            ' matches no row and a new reason is created.
            Dim returnValue As Integer = CInt(Await MiscUtilities.GetNumeric("RefundVoidReasonId", 0))
            Using db = New AppDBContext
                Dim fnd = Await db.VoidReasons.Where(Function(x) x.VoidReasonId = returnValue).CountAsync()
                If fnd > 0 Then
                    Return returnValue
                Else
                    Dim newReason As New VoidReason
                    newReason.ButtonPosition = 0
                    newReason.IsSynced = False
                    newReason.VoidReason1 = "REFUND"
                    newReason.Disabled = False
                    db.VoidReasons.Add(newReason)
                    ' The save must come before VoidReasonId is read, since the id is only known
                    ' after the insert; storing it in the setting lets later calls reuse this row
                    ' instead of adding another.
                    Await db.SaveChangesAsync()
                    Await DatabaseRoutines.SaveNumeric("RefundVoidReasonId", newReason.VoidReasonId)
                    Return newReason.VoidReasonId
                End If
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure 0 is returned, and RefundVoidOrder would then write VoidReasonId = 0 to
            ' the ticket.
            Return 0
        End Try
    End Function

    Public Shared Async Function UpdateRefundOrderId(ByVal refundId As Integer, ByVal orderId As Integer) As Task(Of Boolean)
        Try
            ' Returns True even when no refund row matched, because the affected row count is
            ' ignored.
            Await mAdo.SqlExecuteAsync("Update Refunds Set TicketId = " & orderId & " Where RefundId = " & refundId)
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function RefundVoidOrder(ByVal orderId As Integer, ByVal refundId As Integer, ByVal voidUserId As Integer) As Task(Of Boolean)
        Try
            Dim voidId As Integer = Await RefundVoidReasonId()
            ' Settled and Void are set together, so the ticket is closed as well as voided.
            Dim sql As String = "Update Tickets Set RefundId = " & refundId & ", Settled = 1, Void = 1, VoidReasonId = " & voidId & ", VoidUserId = " & voidUserId & " Where TicketId = " & orderId
            Await mAdo.SqlExecuteAsync(sql)
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function GetRefundReasons(Optional storeId As String = "", Optional includeHidden As Boolean = False) As Task(Of IEnumerable(Of RefundReason))
        Try
            Dim sv As New List(Of RefundReason)
            Dim sql As String
            ' Only call-center mode filters by store; other modes list reasons from every store.
            If Not StartupParameters.IsCallCenter Then
                sql = "Select * From RefundReasons Where (Disabled = 0) And (RefundReasonId <> 9) And (RefundReasonId <> 10) And (RefundReasonId <> 12) Order By ButtonPosition"
            Else
                sql = "Select * From RefundReasons Where (StoreId = @StoreId) And (Disabled = 0) And (RefundReasonId <> 9) And (RefundReasonId <> 10) And (RefundReasonId <> 12) Order By ButtonPosition"
            End If

            ' includeHidden replaces the whole query, which drops the disabled, excluded-id and
            ' store filters as well as the ordering.
            If includeHidden = True Then
                sql = "Select * From RefundReasons"
            End If

            Dim cn As SqlConnection = New SqlConnection(ConnectionString.ConnString(False))
            cn.Open()
            Dim cmd As SqlCommand = New SqlCommand(sql, cn)
            ' The parameter is added even when the query does not use it, and a null storeId
            ' becomes an empty string.
            cmd.Parameters.AddWithValue("@StoreId", If(storeId, ""))
            Dim rs As SqlDataReader

            rs = Await cmd.ExecuteReaderAsync()
            While Await rs.ReadAsync
                Dim rr As New RefundReason
                rr.RefundReasonId = DbHelpers.IntOrDefault(rs.Item("RefundReasonId"), 0)
                ' A missing reason text is shown as "-".
                rr.RefundReason1 = DbHelpers.StringOrDefault(rs.Item("RefundReason"), "-")
                rr.Disabled = DbHelpers.BoolOrDefault(rs.Item("Disabled"), False)
                sv.Add(rr)
            End While

            cmd.Dispose()
            rs.Close()

            cn.Close()
            cn.Dispose()
            Return sv
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers must check for Nothing before enumerating the result.
            Return Nothing
        End Try
    End Function

End Class
