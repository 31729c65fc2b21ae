' Seeds the employee action lookup table and removes one numeric location setting, both as private
' async steps of the partial DatabaseVersionCheck class. Each method sends fixed SQL text through
' the shared mAdo helper's SqlExecuteAsync and awaits it, so statements run one after another in
' source order. Neither method returns a value or rethrows. Any exception is passed to
' ErrorLog.WriteErrorLog and the method completes normally, so a caller awaiting them cannot tell
' success from failure.
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports PosExtensions.Database.Concurrency.Helpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Inserts 21 EmployeeActions rows with ActionId 1 through 21, each paired with an upper-cased
    ''' description and an AuditAlert flag of 0 or 1. The statements are not wrapped in a
    ''' transaction here, so a failure partway leaves the earlier rows in place and skips the rest.
    ''' For example, if the insert for ActionId 5 throws, rows 1 to 4 remain and rows 5 to 21 are
    ''' never attempted. Nothing checks for existing rows first, so a second run issues the same
    ''' inserts again.
    ''' </summary>
    Private Async Function CopyUserActions() As Task
        Try
            Dim sSql As String
            Dim i As Integer
            ' Each pair of lines sets the id and description, upper-cases the description with
            ' UCase, then concatenates both into the insert text. For example, id 1 yields Values
            ' ('USER LOGIN', 1, 0).
            i = 1 : sSql = "User Login" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 2 : sSql = "New Order" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 3 : sSql = "Recall Order" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 4 : sSql = "Settle Order" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 5 : sSql = "Split Order" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 6 : sSql = "House Account Transaction" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 7 : sSql = "Cash Paid Out" : sSql = UCase(sSql)
            ' Cash Paid Out is one of only three actions flagged with AuditAlert 1. The other two
            ' are No Sale and No Sale Attempt, ids 20 and 21.
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 1 & ")")
            i = 8 : sSql = "Driver Cash In" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 9 : sSql = "Gift Card Add Value" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 10 : sSql = "House Account Payment" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 11 : sSql = "Cash Drop" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 12 : sSql = "Comp" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 13 : sSql = "Retail Transaction" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 14 : sSql = "Settle Order - Gift Card" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 15 : sSql = "PMS Card Verify" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 16 : sSql = "PMS Card Room Post" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 17 : sSql = "Void Order" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 18 : sSql = "Transfer Order" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 19 : sSql = "Transfer Driver" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 0 & ")")
            i = 20 : sSql = "No Sale" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 1 & ")")
            i = 21 : sSql = "No Sale Attempt" : sSql = UCase(sSql)
            Await mAdo.SqlExecuteAsync("Insert Into EmployeeActions (ActionDescription, ActionId, AuditAlert) Values ('" & sSql & "', " & i & ", " & 1 & ")")
        Catch ex As Exception
            ' Logging takes the place of propagation, so the caller continues as if every insert
            ' had run.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' Removes every LocationSettingsNumeric row whose Settingkey is SettleScreenDelay. When no
    ''' such row exists, the delete affects nothing and raises no error. Failures are logged and
    ''' swallowed as in CopyUserActions, so the awaiting caller always sees a completed task.
    ''' </summary>
    Private Async Function DeleteSettleScreenDelaySetting() As Task
        Try
            Await mAdo.SqlExecuteAsync("Delete From LocationSettingsNumeric Where Settingkey = 'SettleScreenDelay'")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
