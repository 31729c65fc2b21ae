' Records end-of-day results and follow-up actions: queuing the report email, writing notes,
' temperature and weather onto the BusinessDayLog row whose LogId is the EndOfDayInfo's
' EndOfDayID, voiding a ticket and its transactions, and reading a day's drawer reset logs. Each
' method catches any exception, logs it and returns False, or Nothing for the log query, so
' callers see a failure only through the return value. The three BusinessDayLog updates are
' independent and can run in any order.
Imports LormeTia
Imports System.Data.Entity
Imports Microsoft.VisualBasic
Imports SettingsHelpers.ErrorLog

Namespace Manager.EndOfDay
Partial Public Class ManagerEndOfDay

    Public Shared Async Function SendEmailEndOfDayReports(dto As EmailEndOfDayReportDTO) As Task(Of Boolean)
        Try
            ' No recipients counts as success, and nothing is queued.
            If Trim(dto.Recipients) = String.Empty Then Return True

            Dim reportEmails = dto.Recipients.Replace(" ", String.Empty)
            Dim emailAddresses = reportEmails.Split(",")

            ' One invalid address rejects the whole list, and no message is queued.
            For Each address In emailAddresses
                If Not _customerInfo.IsValidEmail(Trim(address)) Then Return False
            Next

            ' The message is inserted as not yet sent, with SentBy 0 and the comma-joined address
            ' list.
            Await InsertEmailMessage(New EmailMessage With {
                                                         .Email = reportEmails,
                                                         .IsSent = False,
                                                         .Message = dto.ReportText,
                                                         .Subject = dto.EmailSubject,
                                                         .TimeStamp = Now,
                                                         .SentBy = 0
                                                         })
            Return True
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function UpdateNotes(endOfDay As EndOfDayInfo) As Task(Of Boolean)
        Dim s As String

        Try
            s = endOfDay.EndOfDayNotes
            ' Nothing for notes fails without touching the row, while notes that are blank after
            ' stripping are saved as "n/a".
            If s Is Nothing Then Return False
            ' The date separator, single and double quotes, and '#' are removed before the text
            ' goes between quotes in the SQL, and the result is cut to 255 characters.
            s = s.Replace(DateChar, String.Empty)
            s = s.Replace("'", String.Empty)
            s = s.Replace(ChrW(34), String.Empty)
            s = s.Replace("#", String.Empty)
            s = Trim(s)
            If Len(s) = 0 Then s = "n/a"

            Await SqlExecuteAsync("Update BusinessDayLog Set HistoricalNotes = '" & Left(s, 255) &
                                  "' Where LogId = " & endOfDay.EndOfDayID.ToString)

            Return True
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function UpdateTemperature(endOfDay As EndOfDayInfo) As Task(Of Boolean)
        Dim cmd As String

        Try
            cmd = "Update BusinessDayLog Set TemperatureId = " & endOfDay.TemperatureID &
                  " Where LogId = " & endOfDay.EndOfDayID
            Await SqlExecuteAsync(cmd)

            Return True
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function UpdateWeather(endOfDay As EndOfDayInfo) As Task(Of Boolean)
        Dim cmd As String

        Try
            cmd = "Update BusinessDayLog Set WeatherImageId = " & endOfDay.WeatherImageId &
                  " Where LogId = " & endOfDay.EndOfDayID
            Await SqlExecuteAsync(cmd)

            Return True
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function VoidOrder(orderId As Integer, managerId As Integer) As Task(Of Boolean)
        Dim cmd As String

        Try
            ' The ticket is marked both void and settled, so it no longer matches the unsettled
            ' query in EndOfDayOrdersToVoid.
            cmd = "Update Tickets Set Void = -1, Settled = -1, VoidUserId = " & managerId &
                  ", VoidReasonId = 11 Where TicketId = " & orderId
            Await SqlExecuteAsync(cmd)

            ' If this second update throws, the ticket stays voided and False is returned.
            cmd = "Update Transactions Set Void = -1 Where TicketId = " & orderId
            Await SqlExecuteAsync(cmd)

            Return True
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function GetDrawerResetLogs(businessDayLogId As Integer) _
        As Task(Of IEnumerable(Of DrawerResetLog))
        Try
            Using db As New AppDBContext
                ' Awaiting inside the Using builds the list before the context is disposed. No
                ' matching rows give an empty list, while Nothing means the query failed.
                Return Await db.DrawerResetLog.
                    Where(Function(x) x.BusinessDayLogId = businessDayLogId).
                    OrderBy(Function(x) x.DrawerResetId).ToListAsync
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
End Namespace
