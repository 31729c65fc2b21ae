' Keeps tablet-server print work in the database and hands it out: customer receipt requests,
' stored as rows with a ticket and printer id, and print job entities. The insert and save methods
' add work, and the two Print methods read pending work and mark it consumed in the same call,
' receipts by deleting their rows and jobs by setting IsPrinted, so each item reaches a caller
' once. Every method catches any exception, logs it, and returns Nothing or False instead of
' throwing.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia

Public Class TabletServer

    Public Shared Async Function PrintTabletServerCustomerReceipts() As Task(Of IEnumerable(Of TabletServerCustomerReceipt))
        Try
            Dim receipts As New List(Of TabletServerCustomerReceipt)
            Dim sql As String = "Select TabletServerCustomerReceiptId, TicketId, PrinterId From TabletServerCustomerReceipts"
            Using cn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                cn.Open()
                Dim cmd As SqlCommand = New SqlCommand(DatabaseRoutines.CleanSql(sql), cn)
                Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync
                    While Await dr.ReadAsync
                        Dim rec As New TabletServerCustomerReceipt

                        ' The second argument to IntOrDefault is the fallback, so ids fall back to
                        ' 0 while the printer falls back to 1.
                        rec.TabletServerCustomerReceiptId = Common.DbHelpers.IntOrDefault(dr("TabletServerCustomerReceiptId"), 0)
                        rec.TicketId = Common.DbHelpers.IntOrDefault(dr("TicketId"), 0)
                        rec.PrinterId = Common.DbHelpers.IntOrDefault(dr("PrinterId"), 1)
                        receipts.Add(rec)
                    End While
                    ' Every row read is then deleted, so each request is returned only once; an empty read
                    ' skips the delete.
                    If receipts.Count > 0 Then
                        ' One numbered placeholder per receipt, so three receipts give "In
                        ' ({0},{1},{2})", matched by position to the id array passed below.
                        sql = "Delete From TabletServerCustomerReceipts Where TabletServerCustomerReceiptId In (" & String.Join(",", receipts.Select(Function(r, k) "{" & k & "}")) & ")"
                        Using db As New AppDBContext
                            ' The delete runs on a separate context and connection while the
                            ' reader is still open, and only after all rows have been read.
                            Await db.Database.ExecuteSqlCommandAsync(sql, receipts.Select(Function(r) CObj(r.TabletServerCustomerReceiptId)).ToArray())
                        End Using
                    End If
                    cmd.Dispose()
                    dr.Close()
                    cn.Close()
                    cn.Dispose()
                    ' If the delete throws, the catch returns Nothing, so receipts already read
                    ' are not returned.
                    Return receipts
                End Using
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "PrintTabletServerCustomerReceipts", "C:\Users\devuser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Devices\Printers\Receipt\TabletServer.vb", 45)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function PrintTabletServerPrintJobs() As Task(Of IEnumerable(Of TabletServerPrintJob))
        Try
            Using db As New AppDBContext
                ' Loads every job not yet printed, with no ordering or limit.
                Dim printJobs = Await db.TabletServerPrintJobs.Where(Function(x) x.IsPrinted = False).ToListAsync
                For Each job In printJobs
                    job.IsPrinted = True
                Next
                ' All the flags are saved in one call, so the returned jobs already show IsPrinted
                ' as True; if saving fails, Nothing is returned instead.
                Await db.SaveChangesAsync
                Return printJobs
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "PrintTabletServerPrintJobs", "C:\Users\devuser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Devices\Printers\Receipt\TabletServer.vb", 60)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function InsertTabletServerCustomerReceiptEntry(orderId As Integer, printerId As Integer) As Task(Of Boolean)
        Try
            Dim sql As String = "Insert Into TabletServerCustomerReceipts (TicketId, PrinterId, TimeDateStamp) "
            ' Both values are integers, so they are concatenated directly, and GetDate stamps the
            ' row with the database server's time.
            sql &= "Values (" & orderId & ", " & printerId & ", GetDate())"
            Await mAdo.SqlExecuteAsync(sql)
            ' True means only that the insert ran without an exception.
            Return True
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "InsertTabletServerCustomerReceiptEntry", "C:\Users\devuser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Devices\Printers\Receipt\TabletServer.vb", 72)
            Return False
        End Try
    End Function

    Public Shared Async Function SaveTabletServerPrintJob(printJob As TabletServerPrintJob) As Task(Of Boolean)
        Try
            Using db As New AppDBContext
                db.TabletServerPrintJobs.Add(printJob)
                Await db.SaveChangesAsync
            End Using
            ' True is returned once SaveChanges completes, after the context has been disposed.
            Return True
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "SaveTabletServerPrintJob", "C:\Users\devuser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Devices\Printers\Receipt\TabletServer.vb", 85)
            Return False
        End Try
    End Function

End Class
