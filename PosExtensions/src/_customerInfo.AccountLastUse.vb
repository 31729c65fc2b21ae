' Looks up when a customer account was last used and returns it as a display string. It reads the
' transaction with the highest TransactionId that is not voided. The result starts as the
' translated NEVER text, so an account with no such transaction returns that text unchanged. Any
' exception is logged and becomes the literal ERROR instead of propagating.
Imports SettingsHelpers
Imports System.Data.SqlClient
Imports LormeTia
Imports Microsoft.VisualBasic

Partial Public Class _customerInfo
    Private Shared Async Function GetCustomerAccountLastUse(ByVal customerAccountId As Integer) As Task(Of String)
        Try
            Dim result = String.Empty
            result = Await _translations.TranStr(Enums.eScreenID.Button, "NEVER")
            Dim lastUse As String = result
            '
            Dim SqlString As String = String.Empty
            ' Ordering by TransactionId rather than TimeDateStamp takes the most recently inserted
            ' row, and Top 1 makes the loop below run at most once.
            sqlString = "Select Top 1 TimeDateStamp From CustomerAccountTransactions Where (Void=0) And CustomerAccountId = @customerAccountId Order By TransactionId Desc"
            Using connect As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                connect.Open()
                Using cmd As New SqlClient.SqlCommand(sqlString, connect)
                    cmd.Parameters.AddWithValue("@customerAccountId", customerAccountId)
                    Using dataReader As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
                        While Await dataReader.ReadAsync
                            Dim timeDateStamp As Date = Common.DbHelpers.DateOrDefault(dataReader("TimeDateStamp"), Now)
                            lastUse = FormatDateTime(timeDateStamp, DateFormat.ShortDate) & " " & CDate(dataReader("TimeDateStamp")).ToShortTimeString
                        End While
                        cmd.Dispose()
                        dataReader.Close()
                        connect.Close()
                        connect.Dispose()
                    End Using
                End Using
            End Using
            '
            Return lastUse
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return ("ERROR")
        End Try
    End Function

End Class
