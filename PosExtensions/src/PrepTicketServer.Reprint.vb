' Marks an order's prep ticket rows unprinted and wraps their text in REPRINT markers so they
' print again, returning False after logging any failure.
Imports SettingsHelpers

Public Class PrepTicketServer
    Public Shared Async Function ReprintPrepTicketServer(ByVal orderId As Integer, ByVal remotePrinterId As Integer) As Task(Of Boolean)
        Try
            Dim s As String = "Update PrepTickets " & _
                "Set IsPrinted=0, PrepText = N'REPRINT' + [PrepText] + N'REPRINT' " & _
                "Where TicketId = " & orderId

            ' A nonzero id converts to True and limits the reprint to that printer, so zero
            ' reprints on all printers.
            If remotePrinterId Then
                s &= " And PrepPrinterId = " & remotePrinterId
            End If

            Await mAdo.SqlExecuteAsync(s)

            Return True
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function
End Class
