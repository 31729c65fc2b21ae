' Writes an age verification record for an order as one SQL insert, built as text from the method
' id, order id, birthdate and description and run through mAdo asynchronously. Errors are logged
' and swallowed, so the caller's await finishes either way.
Imports LormeTia
Imports SettingsHelpers
Imports System.Threading.Tasks

Partial Public Class OrderEntry

#Region "Save Entries"
    Public Shared Async Function SaveAgeVerificationMethodLogEntityFramework(orderId As Integer, ageVerificationLog As AgeVerificationLog) _
        As Task

        Try

            ' This is to only confirm id is present, no need for EntityFramework, straight SQL required
            Dim strSql = "Insert Into AgeVerificationLog (AgeVerificationMethodId, TicketId, Birthdate, Description) Values("
            strSql &= ageVerificationLog.AgeVerificationMethod.AgeVerificationMethodId.ToString & ", "
            strSql &= orderId.ToString & ", "
            ' DateChar wraps the birthdate on both sides, and on the next line single quotes are
            ' doubled so the description stays inside its quoted literal.
            strSql &= DatabaseRoutines.DateChar().ToString & ageVerificationLog.Birthdate.ToString & DatabaseRoutines.DateChar().ToString & ", '"
            strSql &= ageVerificationLog.Description.ToString.Replace("'", "''") & "'"
            strSql &= ")"

            Await mAdo.SqlExecuteAsync(strSql)

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

End Class
