' Handles incoming caller-ID events for the customer info screen. Box messages are fixed-column
' text: the phone and name are cut out by position, the number is trimmed to the configured length
' and formatted, and a matching customer is looked up over HTTP. The call is then optionally saved
' through a SQL insert, optionally announced through the messenger, and the caller ID list is
' reloaded. Modem messages arrive with name and phone already separated. Both handlers only log
' exceptions.
Imports System.Threading.Tasks
Imports LormeTia
Imports LormeTia.Enums
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.CustomerInfo
Imports CommunityToolkit.Mvvm.Messaging
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace ViewModels.CustomerInfo
Partial Public Class CustomerInfoViewModel
    Inherits BaseViewModel

  Private Async Function CallReceived(message As CallerIdBoxCallReceivedMessage) As Task
    Try
      Dim CallerIDText As String = message.Received
      Dim LineNo As String = ""
      Dim CallerIDIO As String = ""
      Dim CallerName As String = ""
      Dim blnRing As Boolean = False
      Dim CallerIdFromPhoneNumber As Integer = 0
      Dim CallerLineType As String = ""
      Dim intCheck As Integer = 0
      ' RS232 text is cut to start after the first "$" and shortened by 21 characters; text under
      ' 21 characters gives Mid a negative length, which throws and ends up in the log.
      If message.BoxInterface = eCallerIDBoxInterface.Rs232 Then
        intCheck = InStr(CallerIDText, "$")
        CallerIDText = Mid(CallerIDText, intCheck + 1, Len(CallerIDText) - 21)
      End If
      CallerIDText = Replace(CallerIDText, "$", "")
      ' A space in column 4 marks a ring record; any other character there is kept as the line
      ' type.
      If Mid(CallerIDText, 4, 1) = " " Then
        blnRing = True
      Else
        CallerLineType = Mid(CallerIDText, 4, 1)
        blnRing = False
      End If
      If blnRing = True Then
        LineNo = Mid(CallerIDText, 1, 2)
      Else
        LineNo = "1"
      End If

      ' Phone is columns 32–45 and name 46–60; "555-123-4567" loses its dashes, and with a format
      ' length of 7, Right keeps "1234567".
      CallerIDIO = Trim(Mid(CallerIDText, 32, 14))
      CallerIDIO = Replace(CallerIDIO, "-", "")
      CallerName = Trim(Mid(CallerIDText, 46, 15))
      LineNo = Trim(Mid(CallerIDText, 1, 2))
      CallerIDIO = Right(CallerIDIO, Dataservice.PhoneFormatSettings.PhoneNumberFormatLength)
      CallerIDIO = PosExtensions._customerInfo.FormatPhoneCallerId(CallerIDIO, Dataservice.PhoneFormatSettings)
      CallerIdFromPhoneNumber = Await Dataservice.HttpClient.CustomerIdFromPhoneNumber(CallerIDIO)
      CallerIDText = Replace(CallerIDText, "'", "`")
      CallerIDText = Replace(CallerIDText, "#", "")
      CallerName = Replace(CallerName, "'", "`")
      CallerName = Replace(CallerName, "#", "")
      ' A customer match replaces the name sent by the box.
      If CallerIdFromPhoneNumber > 0 Then
        CallerName = Await Dataservice.HttpClient.FormatCustomerNameFromCustomerId(CallerIdFromPhoneNumber, False)
      End If
      If message.SaveCalls Then
        ' Single quotes are doubled inside the literals; the raw text is capped at 200 characters,
        ' the name at 50 and sent as Unicode.
        Dim sCommand As String = "Insert Into CallerIdEntries (CallerIdLine, CallerIdIO, CallerIdType, CallerIdString, " &
                               "CallerIdPhone, CallerIdName, TimeDateStamp) Values('" & Replace(LineNo, "'", "''") & "', '" & Replace(CallerLineType, "'", "''") & "', '" &
                               Replace(Mid(CallerIDText, 6, 1), "'", "''") & "', '" & Replace(Left(CallerIDText, 200), "'", "''") & "', '" &
                               Replace(Replace(CallerIDIO, "-", ""), "'", "''") & "', N'" &
                               Replace(Left(CallerName, 50), "'", "''") & "', GetDate()"
        sCommand = sCommand & ")"
        Await Dataservice.SqlExecute(sCommand)
      End If
      If message.ShowPopup Then
        WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Title = TT_INCOMINGCALL, .Message = CallerName & ControlChars.NewLine & CallerIDIO, .MessageType = NotificationMessageType.Alert})
        Dim x As New XamarinSnackBarMessage With {.BackgroundColor = "darkgreen", .TextColor = "white",
                                                  .Text = $"{TT_INCOMINGCALL} {CallerName}{ControlChars.NewLine}{CallerIDIO}"}
        WeakReferenceMessenger.Default.Send(Of XamarinSnackBarMessage)(x)
      End If
      ' A failure anywhere above skips this refresh.
      Await ServiceReferences.CustomerInfoRef.FillCallerIdList()
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Function

  Private Async Function CallerIdModemCallReceived(message As CallerIdModemCallReceivedMessage) As Task
    Try
      ' Here the list is refreshed before the alert, not after.
      Await ServiceReferences.CustomerInfoRef.FillCallerIdList()
      If message.ShowNotification Then
        WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {.Title = "Incoming Call", .Message = message.Name & ControlChars.NewLine & PosExtensions._customerInfo.FormatPhoneCallerId(message.Phone, PhoneFormatSettings), .MessageType = NotificationMessageType.Alert})
      End If
    Catch ex As Exception
      ErrorLog.WriteErrorLog(ex)
    End Try
  End Function

End Class
End Namespace
