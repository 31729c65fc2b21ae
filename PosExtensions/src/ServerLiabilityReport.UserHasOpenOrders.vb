' Reports whether a user still has unsettled, non-void, unarchived tickets, judged by whether the
' query returns any row; ServerLiabilityReportInfo uses the answer to set the end-shift button
' when no balance is due.
Imports System.Data.SqlClient
Imports SettingsHelpers

Partial Public Class ServerLiabilityReport

    Private Async Function UserHasOpenOrders(UserId As Integer) As Task(Of Boolean)

        Try

            Dim strSQL As String = String.Empty
            Dim DBConnection As SqlConnection
            Dim DBCommand As SqlCommand
            Dim reader As SqlDataReader

            Dim blnHasTickets As Boolean = True

            strSQL = "SELECT Distinct UserId "
            strSQL = strSQL & "FROM Tickets Where Settled=0 And Void=0 And Archived = 0"
            ' A UserId of 0 drops the user filter, so the answer covers all users.
            If UserId <> 0 Then
                strSQL = strSQL & " And (Tickets.UserId = @UserId)"
            End If

            DBConnection = New SqlConnection(ConnectionString.ConnString(False))
            DBConnection.Open()
            DBCommand = New SqlCommand(strSQL, DBConnection)
            DBCommand.Parameters.AddWithValue("@UserId", UserId)
            reader = Await DBCommand.ExecuteReaderAsync
            blnHasTickets = reader.HasRows

            DBCommand.Dispose()
            reader.Close()
            DBConnection.Close()
            DBConnection.Dispose()

            Return blnHasTickets

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "UserHasOpenOrders")
            ' Errors are logged and answered with True, the same result as finding open tickets.
            Return True
        End Try
    End Function

End Class
