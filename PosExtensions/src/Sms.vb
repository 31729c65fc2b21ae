' Sends SMS messages through Twilio and stores or reads SMS log records in the app database. Every
' function catches its own exceptions, writes them to the error log and returns a value that
' signals failure instead of throwing. The send path also broadcasts a success or error
' NotificationMessageInfo through WeakReferenceMessenger. Each log function opens and disposes its
' own AppDBContext.
Imports SettingsHelpers.ErrorLog
Imports System.Threading.Tasks
Imports LormeTia
Imports Twilio
Imports System.Data.Entity
Imports CommunityToolkit.Mvvm.Messaging

Public Class Sms
    Public Shared Async Function SendTwilioSMS(toNumber As String, fromNumber As String, accountSid As String, authToken As String, message As String) As Task(Of String)
        Try
            ' Send SMS using Twilio
            TwilioClient.Init(accountSid, authToken)
            ' WELSANEX_TWILIO_URL sends the client's requests to that address (the stand-in) instead.
            Dim twilioApiUrl = Environment.GetEnvironmentVariable("WELSANEX_TWILIO_URL")
            ' VB treats a Nothing string as equal to "", so an unset variable keeps the default
            ' client. The override must come after Init, because it replaces the client that Init
            ' set.
            If twilioApiUrl <> "" Then TwilioClient.SetRestClient(New Twilio.Clients.TwilioRestClient(accountSid, authToken, httpClient:=New Twilio.Http.SystemNetHttpClient(New System.Net.Http.HttpClient(New ApiAddressHandler(twilioApiUrl)))))
            Dim x = Twilio.Rest.Api.V2010.Account.MessageResource.CreateAsync(
                to:=New Twilio.Types.PhoneNumber(toNumber),
                from:=New Twilio.Types.PhoneNumber(fromNumber.ToString()),
                body:=message)
            Dim tx = Await x
            ' The notification goes out before the Sid is returned, so listeners learn of success
            ' even if the caller ignores the result.
            WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo() With {.Message = "SMS Sent successfully with Twilio Sid " & tx.Sid, .MessageType = NotificationMessageType.Information, .Title = "SMS Sent"})
            Return tx.Sid
        Catch ex As Exception
            WriteErrorLog(ex)
            WeakReferenceMessenger.Default.Send(Of NotificationMessageInfo)(New NotificationMessageInfo() With {.Message = "Error sending SMS: " & ex.Message, .MessageType = NotificationMessageType.Error, .Title = "SMS Error"})

            ' Callers must check for this literal string, since no exception escapes.
            Return "error"
        End Try
    End Function

    Public Shared Async Function SaveSmsLog(smsLogInfo As SmsLogInfo) As Task(Of Boolean)
        Try
            Using db As New AppDBContext
                db.SmsLog.Add(smsLogInfo)
                Await db.SaveChangesAsync
                Return True
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function GetSmsLog(startDate As Date, endDate As Date) As Task(Of IEnumerable(Of SmsLogInfo))
        Try
            Using db As New AppDBContext
                ' Both date bounds are inclusive, and results are ordered newest Id first. Nothing
                ' is returned on a database error, while a range with no rows gives an empty list.
                Return Await db.SmsLog.Where(Function(x) x.TimeStamp >= startDate And x.TimeStamp <= endDate).OrderByDescending(Function(x) x.Id).ToListAsync

            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
