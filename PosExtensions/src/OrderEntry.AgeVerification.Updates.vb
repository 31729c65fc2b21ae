' Adds and edits rows in the AgeVerificationMethods table by building SQL text from an
' AgeVerificationMethod object's fields. The insert runs through mAdo, then opens its own
' connection to look up the new row's id by name, because the insert statement returns nothing.
' Both methods first replace an empty name or keyboard prompt with "-", which also changes the
' caller's object. Errors are logged and reported as 0 from the insert or False from the update.
Imports System.Data.SqlClient
Imports LormeTia
Imports Microsoft.VisualBasic
Imports PosExtensions.Common
Imports SettingsHelpers

Partial Public Class OrderEntry

    Public Shared Async Function InsertAgeVerificationMethodAndReturnID(AgeVerificationMethod As AgeVerificationMethod) As Task(Of Integer)

        Try

            Dim thisID As Integer = 0
            Dim strSql As String = String.Empty

            ' Len returns 0 for Nothing as well as for "", so a missing name and a missing prompt
            ' are both stored as "-".
            If Len(AgeVerificationMethod.AgeVerificationMethod1) = 0 Then AgeVerificationMethod.AgeVerificationMethod1 = "-"
            If Len(AgeVerificationMethod.KeyboardPrompt) = 0 Then AgeVerificationMethod.KeyboardPrompt = "-"

            strSql = "Insert Into AgeVerificationMethods (AgeVerificationMethod, ButtonPosition, ShowKeyboard, KeyboardPrompt) Values("
            strSql &= "'" & DatabaseRoutines.CleanSql(AgeVerificationMethod.AgeVerificationMethod1).ToString & "', "
            strSql &= AgeVerificationMethod.ButtonPosition.ToString & ", "
            ' CInt(True) is -1 in VB, so Math.Abs turns True into 1 and leaves False as 0.
            strSql &= Math.Abs(CInt(AgeVerificationMethod.ShowKeyboard)) & ", "
            strSql &= "'" & DatabaseRoutines.CleanSql(AgeVerificationMethod.KeyboardPrompt).ToString & "'"
            strSql &= ")"

            Await mAdo.SqlExecuteAsync(strSql)

            ' The id is found by name, highest id first, so if two rows share a name the newest
            ' one wins. The name searched for is the "-" substitute when it was blank.
            strSql = "Select Top 1 AgeVerificationMethodId From AgeVerificationMethods "
            strSql &= "Where AgeVerificationMethod = @AgeVerificationMethod "
            strSql &= "Order By AgeVerificationMethodId Desc "

            Using mConn = New SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                mConn.Open()

                Dim cmd As New SqlClient.SqlCommand(strSql, mConn)
                cmd.Parameters.AddWithValue("@AgeVerificationMethod", AgeVerificationMethod.AgeVerificationMethod1)
                Dim rd As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync

                ' Top 1 means this loop runs at most once. If no row matches, thisID stays 0.
                While Await rd.ReadAsync
                    thisID = DbHelpers.IntOrDefault(rd.Item("AgeVerificationMethodId"), 0)
                End While

                cmd.Dispose()
                rd.Close()
                mConn.Close()
                mConn.Dispose()
            End Using

            Return thisID

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "InsertAgeVerificationMethodAndReturnID")
            ' A failure returns 0, the same value as a failed lookup, so callers cannot tell the
            ' two apart.
            Return 0
        End Try

    End Function

    Public Shared Async Function UpdateAgeVerificationMethod(AgeVerificationMethod As AgeVerificationMethod) As Task(Of Boolean)

        Try

            Dim strSql As String = String.Empty

            If Len(AgeVerificationMethod.AgeVerificationMethod1) = 0 Then AgeVerificationMethod.AgeVerificationMethod1 = "-"
            If Len(AgeVerificationMethod.KeyboardPrompt) = 0 Then AgeVerificationMethod.KeyboardPrompt = "-"

            strSql = "Update AgeVerificationMethods "

            strSql &= "Set ButtonPosition = " & AgeVerificationMethod.ButtonPosition.ToString & ", "
            strSql &= "AgeVerificationMethod='" & DatabaseRoutines.CleanSql(AgeVerificationMethod.AgeVerificationMethod1).ToString & "', "
            strSql &= "ShowKeyboard=" & Math.Abs(CInt(AgeVerificationMethod.ShowKeyboard)) & ", "
            strSql &= "KeyboardPrompt='" & DatabaseRoutines.CleanSql(AgeVerificationMethod.KeyboardPrompt).ToString & "' "
            ' An id that matches no row updates nothing, and the method still returns True.
            strSql &= "Where AgeVerificationMethodId = " & AgeVerificationMethod.AgeVerificationMethodId.ToString

            Await mAdo.SqlExecuteAsync(strSql)
            ' True only means the statement ran without an exception, not that any row changed.
            Return True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "UpdateAgeVerificationMethod")
            Return False
        End Try

    End Function

End Class
