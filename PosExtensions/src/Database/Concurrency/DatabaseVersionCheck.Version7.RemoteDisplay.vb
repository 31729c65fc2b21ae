' Brings the database schema up to date by adding columns to OptionalGroups and RemoteDisplayLog,
' but only where a column is not already there, so running the steps again changes nothing. Each
' step catches its own exceptions and writes them to the error log instead of passing them to the
' caller.
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
    ''' <summary>
    ''' Add prevent duplicate modifier levels check to optional groups
    ''' </summary>
    Private Async Function AddPreventDuplicateModifierLevelField() As Task
        Try
            If Await DatabaseHelpers.ColumnExists("OptionalGroups", "PreventDuplicateModifierLevels") = False Then
                Await AddDoubleColumn("OptionalGroups", "PreventDuplicateModifierLevels")
                Await AddIntegerFieldDefaultValue("OptionalGroups", "PreventDuplicateModifierLevels", 0)

                ' A default only fills rows inserted later, so rows that already exist are set to
                ' 0 here.
                Await mAdo.SqlExecuteAsync("Update OptionalGroups Set PreventDuplicateModifierLevels = 0")
            End If
        Catch ex As Exception
            ' The failure is logged and swallowed, so the caller's later upgrade steps still run.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Add customer name and phone number fields to the remote display log
    ''' </summary>
    Private Async Function AddRemoteDisplayCustomerFields() As Task
        Try
            Dim sSql As String = ""

            If Await DatabaseHelpers.ColumnExists("RemoteDisplayLog", "CustomerName") = False Then
                Await DatabaseHelpers.AddVarCharField("RemoteDisplayLog", "CustomerName", 20)

                If sSql.Length > 0 Then Await mAdo.SqlExecuteAsync(sSql)
            End If
            ' Each column is checked on its own, so a run that added only CustomerName still gets
            ' PhoneNumber added next time.
            If Await DatabaseHelpers.ColumnExists("RemoteDisplayLog", "PhoneNumber") = False Then
                Await DatabaseHelpers.AddVarCharField("RemoteDisplayLog", "PhoneNumber", 15)

                If sSql.Length > 0 Then Await mAdo.SqlExecuteAsync(sSql)
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
