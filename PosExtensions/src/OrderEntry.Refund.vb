' Saves refunds and makes sure a "REFUND" paid-out reason and a "REFUND" paid-out vendor exist,
' creating each on first use. The id of each is stored as a numeric setting, so later calls reuse
' the same row. Each method opens its own AppDBContext, logs any exception and returns 0 instead
' of throwing, so callers must treat 0 as failure.
Imports System.Data.Entity
Imports System.Threading.Tasks
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Utilities

Partial Public Class OrderEntry

    Public Shared Async Function SaveRefund(refund As Refund) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                db.Refunds.Add(refund)
                Await db.SaveChangesAsync()
                ' SaveChangesAsync writes the generated key back into the tracked entity, which is
                ' why RefundId is only read after the save.
                Return refund.RefundId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function RefundPayoutReasonId() As Task(Of Integer)
        Try
            Dim storedId = Await MiscUtilities.GetNumeric("RefundPayoutReasonId")
            ' The stored value is narrowed to Integer. It is trusted only if a row with that id
            ' still exists, so a missing setting or a deleted row both lead to a new row.
            Dim storedReasonId As Integer = storedId
            Using db As New AppDBContext
                If Await db.PaidOutReasons.CountAsync(Function(x) x.PaidOutReasonId = storedReasonId) > 0 Then
                    Return storedReasonId
                End If

                Dim entity As New PaidOutReason With {.ButtonPosition = 0, .IsSynced = False, .PaidOutReason1 = "REFUND"}
                db.PaidOutReasons.Add(entity)
                Await db.SaveChangesAsync()
                ' The new row's id is saved under the same key, so the next call finds it and
                ' returns early instead of adding another "REFUND" row.
                Await DatabaseRoutines.SaveNumeric("RefundPayoutReasonId", entity.PaidOutReasonId)

                Return entity.PaidOutReasonId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Shared Async Function RefundPayoutVendorId() As Task(Of Integer)
        Try
            Dim storedId = Await MiscUtilities.GetNumeric("RefundPayoutVendorId")
            Dim storedVendorId As Integer = storedId
            Using db As New AppDBContext
                If Await db.PaidOutVendors.CountAsync(Function(x) x.PaidOutVendorId = storedVendorId) > 0 Then
                    Return storedVendorId
                End If
                ' Follows the same lookup-or-create steps as RefundPayoutReasonId, applied to
                ' vendors.
                Dim entity As New PaidOutVendor With {.ButtonPosition = 0, .IsSynced = False, .PaidOutVendor1 = "REFUND"}
                db.PaidOutVendors.Add(entity)
                Await db.SaveChangesAsync()
                Await DatabaseRoutines.SaveNumeric("RefundPayoutVendorId", entity.PaidOutVendorId)

                Return entity.PaidOutVendorId
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

End Class
