' Pushes employee clock-in and clock-out punches to 7shifts and checks whether the current user
' has a scheduled shift. Each outcome is reported through WeakReferenceMessenger snackbar and
' notification messages and, when logging is enabled, the request and response are saved. Clock-in
' stores the punch id returned by 7shifts in the TimeSheet row's ThirdPartyId, and clock-out reads
' that id back by timeSheetId, so the clock-in call must have completed for the same row first.
' Every method catches exceptions into the error log rather than rethrowing. A separate helper
' rebuilds the receipt printer settings.
Imports LormeTia
Imports LormeTia.StandardMessages
Imports CloudClient
Imports SettingsHelpers
Imports PosExtensions
Imports PosExtensions.SevenShifts.Models
Imports CommunityToolkit.Mvvm.Messaging

Partial Public Class Repository
    Implements IRepository
    ''' <summary>
    ''' Does nothing unless both the 7shifts integration and time punches are enabled; the punch is
    ''' stamped with the local time at the moment of the call.
    ''' </summary>
    Async Function SaveSevenShiftsTimePunch(timeSheetId As Integer) As Task Implements IRepository.SaveSevenShiftsTimePunch
        Try
            If SevenShiftsSettings.SevenShiftsEnabled AndAlso SevenShiftsSettings.SevenShiftsTimePunchEnabled Then
                Dim response = Await SevenShiftsApi.CreateTimePunch(CurrentUser.ThirdPartyId, CurrentPermission.ThirdPartyId, Now())
                If response.IsSuccessful Then
                    Dim punchId As Long
                    ' If the returned Id is not a valid Long, the TimeSheet row is left unchanged,
                    ' yet the success notification and log entry still follow.
                    If Long.TryParse(response.Id, punchId) Then
                        Dim sql = "Update TimeSheet Set ThirdPartyId = " & punchId & " Where TimeSheetId = " & timeSheetId
                        Await HttpClient.SQLExecute(sql)
                    End If
                    Dim subj = "7shifts Time Punch Successful - Clock In"
                    Dim msg = "The 7shifts time punch has been saved successfully."
                    ' Success messages depend on the notifications setting, while the failure
                    ' messages in the Else branch are sent regardless of it.
                    If SevenShiftsSettings.SevenShiftsNotificationsEnabled Then
                        WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage() With {.Text = msg, .BackgroundColor = "darkgreen", .TextColor = "white"})
                        WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = msg, .MessageType = NotificationMessageType.Success, .Title = subj})
                    End If
                Else
                    Dim subj = "7shifts Time Punch Failed - Clock In"
                    WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage() With {.Text = subj & " " & response.ErrorMessage, .BackgroundColor = "red", .TextColor = "white"})
                    WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = response.ErrorMessage, .MessageType = NotificationMessageType.Error, .Title = subj})
                End If

                ' The log entry is written for both outcomes, with Status derived from
                ' IsSuccessful.
                If SevenShiftsSettings.SevenShiftsLoggingEnabled Then
                    Dim logItem As New SevenShiftsLogInfo With {.TransactionType = "clock-in", .TimeStamp = Now(), .Status = If(response.IsSuccessful, "ok", "error"), .Request = response.Request, .Response = response.Response}
                    Await HttpClient.SaveSevenShiftsLog(logItem)
                End If
            End If
        Catch ex As Exception
            ' Errors are only logged, so the awaiting caller sees the task complete normally.
            Call SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds ReceiptPrinterSettings from the stored ManualDiscountText and the current Taxes; if
    ''' reading the setting fails, the previous settings object stays in place and the user is told
    ''' a restart is needed.
    ''' </summary>
    Private Async Function GetReceiptPrinterSettings() As Task
        Try
            ReceiptPrinterSettings = New ReceiptPrinterSettings With {
                .ManualDiscountText = Await GetStringSetting("ManualDiscountText"),
                .TaxSettings = Taxes}
        Catch ex As Exception
            WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Title = "Program Settings Updated", .Message = "The program settings have been updated. Program restart required.", .MessageType = NotificationMessageType.Information})
            WriteErrorLog(ex)
        End Try
    End Function
    Async Function SaveSevenShiftsUpdateTimePunch(timeSheetId As Integer) As Task Implements IRepository.SaveSevenShiftsUpdateTimePunch
        Try
            If SevenShiftsSettings.SevenShiftsEnabled AndAlso SevenShiftsSettings.SevenShiftsTimePunchEnabled Then
                ' The id saved during clock-in for this time sheet identifies the punch that gets
                ' updated with the clock-out time.
                Dim id = Await HttpClient.GetTimeSheetThirdPartyId(timeSheetId)
                Dim response = Await SevenShiftsApi.UpdateTimePunch(id, Now(), True)
                If response.IsSuccessful Then
                    Dim subj = "7shifts Time Punch Successful - Clock Out"
                    Dim msg = "The 7shifts time punch has been updated successfully."
                    If SevenShiftsSettings.SevenShiftsNotificationsEnabled Then
                        WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage() With {.Text = msg, .BackgroundColor = "darkgreen", .TextColor = "white"})
                        WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = msg, .MessageType = NotificationMessageType.Success, .Title = subj})
                    End If
                Else
                    Dim subj = "7shifts Time Punch Failed - Clock Out"
                    WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage() With {.Text = subj & " " & response.ErrorMessage, .BackgroundColor = "red", .TextColor = "white"})
                    WeakReferenceMessenger.Default.Send(New NotificationMessageInfo() With {.Message = response.ErrorMessage, .MessageType = NotificationMessageType.Error, .Title = subj})
                End If

                If SevenShiftsSettings.SevenShiftsLoggingEnabled Then
                    Dim logItem As New SevenShiftsLogInfo With {.TransactionType = "clock-out", .TimeStamp = Now(), .Status = If(response.IsSuccessful, "ok", "error"), .Request = response.Request, .Response = response.Response}
                    Await HttpClient.SaveSevenShiftsLog(logItem)
                End If
            End If
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
    End Function
    Async Function SevenShiftsRetrieveScheduleShift() As Task(Of Boolean) Implements IRepository.SevenShiftsRetrieveScheduleShift
        Try
            Dim result As Boolean = False
            Dim response = Await SevenShiftsApi.RetrieveScheduleShift(CurrentUser.ThirdPartyId)
            ' A null response is replaced by a failed one, so the checks and logging below run
            ' without null tests and the result is False.
            If response Is Nothing Then
                response = New SevenShiftsPosResponse With {.IsSuccessful = False, .ErrorMessage = "Unable to retrieve schedule. Verify that the 7shifts access code is correct.", .Request = "undefined", .Response = "undefined"}
            End If
            ' True only for a successful response whose Id converts to a positive integer; for
            ' example, Id "42" gives True and "0" gives False.
            If response.IsSuccessful AndAlso CInt(response.Id) > 0 Then
                result = True
            Else
                result = False
            End If

            If SevenShiftsSettings.SevenShiftsLoggingEnabled Then
                Dim logItem As New SevenShiftsLogInfo With {.TransactionType = "schedule enforcement", .TimeStamp = Now(), .Status = If(response.IsSuccessful, "ok", "error"), .Request = response.Request, .Response = response.Response}
                Await HttpClient.SaveSevenShiftsLog(logItem)
            End If

            Return result
        Catch ex As Exception
            WriteErrorLog(ex)
            ' Any exception, including an Id that CInt cannot convert, yields True, the same
            ' answer as a found shift, so errors never reach the caller as a missing schedule.
            Return True
        End Try
    End Function
End Class
