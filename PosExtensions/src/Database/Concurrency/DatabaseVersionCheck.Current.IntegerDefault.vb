' Runs two schema and data maintenance steps through mAdo: one moves the email reply-to string
' setting to type id 13, the other adds an integer DEFAULT constraint to a column. Both log any
' exception and return normally.
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function UpdateEmailReplyToAddressSettingTypeId() As Task

        Try

            Dim sQuery As String = "Update LocationSettingsStrings Set LocationSettingsTypeId = 13 Where SettingKey = 'EmailReplyToAddress'"

            Await mAdo.SqlExecuteAsync(sQuery)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    Public Async Function AddIntegerFieldDefaultValue(tableName As String, columnName As String, defaultValue As Integer) As Task

        Try

            ' The constraint name ends with the current hour, minute and second, unpadded, so
            ' 9:05:07 gives "957".
            Dim strQuery As String = "Alter Table [" & tableName & "] Add CONSTRAINT DF__" & tableName & "__" & columnName & "__" & Hour(Now) & Minute(Now) & Second(Now) &
                " DEFAULT " & defaultValue & " FOR " & columnName

            Await mAdo.SqlExecuteAsync(strQuery)

        Catch ex As Exception
            ' Swallowing the error lets later version steps still run.
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

End Class
End Namespace
