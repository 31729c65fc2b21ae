' Writes refund reasons to the RefundReasons table and reads back the new row's id. Insert and
' update build SQL text with the reason passed through CleanSql and run it through mAdo. After
' inserting, the insert opens its own connection and looks up the id with a parameterised query.
' Both methods log any exception and return 0 or False instead of throwing.
Imports LormeTia
Imports System.Runtime.CompilerServices
Imports SettingsHelpers
Imports System.Data.SqlClient

Partial Public Class OrderEntry

    Public Shared Async Function InsertRefundReasonAndReturnId(refundReason As RefundReason) As Task(Of Integer)
        Try
            Dim id As Integer = 0
            Dim sql As String = "Insert Into RefundReasons (RefundReason, Disabled) Values("
            sql = sql & "'" & DatabaseRoutines.CleanSql(refundReason.RefundReason1) & "', "
            ' VB converts True to -1 and False to 0, so Abs stores 1 or 0.
            sql = sql & Math.Abs(CInt(refundReason.Disabled)).ToString()
            sql = sql & ")"
            Await mAdo.SqlExecuteAsync(sql)
            ' Top 1 ordered by id descending picks the highest id among rows with this text, so a
            ' duplicate reason resolves to the newest row; with no match id stays 0.
            sql = "Select Top 1 " & "RefundReasonId" & " From RefundReasons " &
                  "Where RefundReason = @RefundReason " &
                  "Order By RefundReasonId Desc "
            Using dbConn As New SqlConnection(ConnectionString.ConnString(False))
                dbConn.Open()
                Using dbCmd As New SqlCommand(sql, dbConn)
                    ' A Nothing reason is matched as an empty string.
                    dbCmd.Parameters.AddWithValue("@RefundReason", If(refundReason.RefundReason1, String.Empty))
                    Using dbRead As SqlDataReader = Await dbCmd.ExecuteReaderAsync
                        While Await dbRead.ReadAsync
                            id = PosExtensions.Common.DbHelpers.IntOrDefault(dbRead.Item("RefundReasonId"), 0)
                        End While

                        dbCmd.Dispose()
                        dbRead.Close()
                        dbConn.Close()
                        dbConn.Dispose()
                    End Using
                End Using
            End Using
            Return id
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "InsertRefundReasonAndReturnId")
        End Try
        ' Reached only after a logged exception.
        Return 0
    End Function

    Public Shared Async Function UpdateRefundReason(refundReason As RefundReason) As Task(Of Boolean)
        Try
            Dim sql As String = String.Empty
            sql = "Update RefundReasons Set " &
                  "RefundReason='" & DatabaseRoutines.CleanSql(refundReason.RefundReason1) & "', " &
                  "Disabled=" & Math.Abs(CInt(refundReason.Disabled)) &
                  " Where RefundReasonId = " & refundReason.RefundReasonId.ToString
            Await mAdo.SqlExecuteAsync(sql)
            ' True is returned whenever the execute does not throw, whether or not a row had this
            ' id.
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "UpdateRefundReason")
        End Try
        Return False
    End Function

End Class
