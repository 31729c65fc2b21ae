' Creates the MenuItemCounters table, with a start and current quantity per item id, as part of
' the partial DatabaseVersionCheck class.
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports GoogleApi.Entities.Maps.Common.Enums
Imports System.Drawing.Printing

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck



    Private Async Function AddMenuItemCounterTable() As Task
        'MenuItemCounters


        Try

            ' ItemId has no unique constraint, so one item can have several counter rows.
            Dim statement As String = "Create Table MenuItemCounters (Id Int Identity Primary Key, " &
                "ItemId Int, StartQuantity Int, CurrentQuantity Int)"
            Await mAdo.SqlExecuteAsync(statement)

        Catch ex As Exception
            ' Errors are logged and swallowed, so callers cannot tell whether creation succeeded.
            WriteErrorLog(ex)
        End Try

    End Function

End Class
End Namespace
