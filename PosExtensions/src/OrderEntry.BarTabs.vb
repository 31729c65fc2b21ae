' Opens bar tabs and checks a tab's card transactions. StartBarTab saves the tab through Entity
' Framework, then links its ticket to it with a raw SQL update. BarTabPostAuthExists looks for a
' transaction of type 5 on the tab. Both log any exception and return 0 or False.
Imports LormeTia
Imports System.Data.SqlClient

Partial Public Class OrderEntry

    Public Shared Async Function StartBarTab(barTab As BarTab) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                db.BarTabs.Add(barTab)
                ' The save comes first so the BarTabId written to the ticket below is the one the
                ' tab received on insert.
                Await db.SaveChangesAsync
                ' Apostrophes in the name are doubled, for example O'Neil becomes O''Neil, so the
                ' name stays inside the SQL string literal.
                Dim sql As String = "Update Tickets Set BarTabId = " & barTab.BarTabId & ", CustomerName = '" & Replace(barTab.CustomerName, "'", "''") & "' Where TicketId = " & barTab.TicketId
                Await mAdo.SqlExecuteAsync(sql)
            End Using
            Return barTab.BarTabId 'return the barTabId

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' 0 tells the caller the tab was not started.
            Return 0
        End Try
    End Function

    Public Shared Async Function BarTabPostAuthExists(barTabId As Integer) As Task(Of Boolean)
        Try
            Dim reader As SqlDataReader
            Dim sql As String
            Dim found As Boolean = False

            sql = "Select BarTabId From CreditCardTransactions Where TransactionTypeId = 5 And BarTabId = " & barTabId.ToString
            Using cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString())
                cn.Open()
                Using cmd As New SqlCommand(sql, cn)
                    reader = Await cmd.ExecuteReaderAsync
                    While Await reader.ReadAsync 'go through the rows
                        ' Because the query already filters on this tab, a positive barTabId is
                        ' found on the first row; for a zero or negative id, no row passes.
                        If reader("BarTabId") > 0 Then
                            found = True
                            Exit While
                        End If
                    End While
                    cmd.Dispose()
                    reader.Close()
                    cn.Close()
                    cn.Dispose()
                End Using
            End Using
            Return found
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
