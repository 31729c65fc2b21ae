' Adds a 100-character Email column to CallCenterStores, but only when that table exists and lacks
' the column, so repeated runs change nothing; any failure is logged, not thrown.
Imports SettingsHelpers
Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck
    Private Async Function AddCallCenterStoresEmailField() As Task
        Try
            If Await TableExists("CallCenterStores") Then
                If Not Await DatabaseHelpers.ColumnExists("CallCenterStores", "Email") Then
                    Await AddNVarCharField("CallCenterStores", "Email", 100)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddCallCenterStoresEmailField")
        End Try
    End Function
End Class
End Namespace
