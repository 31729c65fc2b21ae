' Sends 7shifts break-start and break-end punches for a time sheet, then reports and records the
' outcome. Both methods follow the same path: check the settings gates, await the API call, send
' messenger notifications through WeakReferenceMessenger, then optionally save a log entry through
' HttpClient. The notifications target both a snackbar and a desktop notification. Neither method
' rethrows, so callers cannot tell success from failure through the returned task.
Imports LormeTia
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions.SevenShifts.Models
Imports SettingsHelpers
Imports System.ComponentModel

Partial Public Class Repository
    Implements INotifyPropertyChanged, IRepository


    ''' <summary>
    ''' Returns once the break-start call, notifications and optional logging are done; the outcome
    ''' is reported only through messages and logs.
    ''' </summary>
    Public Async Function SevenShiftsStartBreak(timeSheet As TimeSheet) As Task Implements IRepository.SevenShiftsStartBreak
        Try
            ' Both the integration flag and the time-punch flag must be on; if either is off,
            ' nothing is sent, shown or logged.
            If SevenShiftsSettings.SevenShiftsEnabled = False OrElse SevenShiftsSettings.SevenShiftsTimePunchEnabled = False Then
                Return
            End If

            Dim Response As SevenShiftsPosResponse = Await SevenShiftsApi.StartBreak(timeSheet)

            ' Success messages go out only when notifications are enabled, but the failure branch
            ' sends its messages regardless of that setting.
            If Response.IsSuccessful = True Then
                Dim Title As String = "7shifts Break Started"
                Dim Message As String = "The 7shifts break has been started successfully."
                If SevenShiftsSettings.SevenShiftsNotificationsEnabled Then
                    'Show toast notification 
                    WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage() With {.Text = Message, .BackgroundColor = "darkgreen", .TextColor = "white"})
                    'Fire notification for windows desktop app
                    WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = Message, .MessageType = NotificationMessageType.Information, .Title = Title})
                End If
            Else
                Dim Title As String = "7shifts Break Start Failed"
                ' The snackbar joins title and error text with one space, while the desktop
                ' notification keeps them in separate fields.
                WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage() With {.Text = Title & " " & Response.ErrorMessage, .BackgroundColor = "red", .TextColor = "white"})
                'Fire notification for windows desktop app
                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = Response.ErrorMessage, .MessageType = NotificationMessageType.Error, .Title = Title})
            End If

            'Log transaction to database
            If SevenShiftsSettings.SevenShiftsLoggingEnabled = True Then

                ' Logging runs after notifications and covers both outcomes, storing the raw
                ' request and response with status "ok" or "error".
                Dim LogInfo As New SevenShiftsLogInfo With {
                            .TransactionType = "break-start",
                            .TimeStamp = Now(),
                            .Status = If(Response.IsSuccessful = True, "ok", "error"),
                            .Request = Response.Request,
                            .Response = Response.Response
                        }
                Await HttpClient.SaveSevenShiftsLog(LogInfo)
            End If


        Catch ex As Exception
            ' Any exception, including a Nothing response or a failed log save, is written here
            ' and swallowed. If the API call itself throws, no notification or database log is
            ' produced.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Mirrors SevenShiftsStartBreak step for step, differing only in the API call, message texts
    ''' and the "break-end" log type.
    ''' </summary>
    Public Async Function SevenShiftsEndBreak(timeSheet As TimeSheet) As Task Implements IRepository.SevenShiftsEndBreak
        Try
            ' Uses the same two settings gates as the start method, so a break can only be ended
            ' under the settings that allow starting one.
            If SevenShiftsSettings.SevenShiftsEnabled = False OrElse SevenShiftsSettings.SevenShiftsTimePunchEnabled = False Then
                Return
            End If

            Dim Response As SevenShiftsPosResponse = Await SevenShiftsApi.EndBreak(timeSheet)

            If Response.IsSuccessful = True Then
                Dim Title As String = "7shifts Break Ended"
                Dim Message As String = "The 7shifts break has been ended successfully."
                If SevenShiftsSettings.SevenShiftsNotificationsEnabled Then
                    'Show toast notification 
                    WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage() With {.Text = Message, .BackgroundColor = "darkgreen", .TextColor = "white"})
                    'Fire notification for windows desktop app
                    WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = Message, .MessageType = NotificationMessageType.Information, .Title = Title})
                End If
            Else
                Dim Title As String = "7shifts Break End Failed"
                WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage() With {.Text = Title & " " & Response.ErrorMessage, .BackgroundColor = "red", .TextColor = "white"})
                'Fire notification for windows desktop app
                WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = Response.ErrorMessage, .MessageType = NotificationMessageType.Error, .Title = Title})
            End If

            'Log transaction to database
            If SevenShiftsSettings.SevenShiftsLoggingEnabled = True Then

                ' Timestamps use local time from Now() when the response arrives, not when the
                ' request was sent.
                Dim LogInfo As New SevenShiftsLogInfo With {
                            .TransactionType = "break-end",
                            .TimeStamp = Now(),
                            .Status = If(Response.IsSuccessful = True, "ok", "error"),
                            .Request = Response.Request,
                            .Response = Response.Response
                        }
                Await HttpClient.SaveSevenShiftsLog(LogInfo)
            End If


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


End Class
