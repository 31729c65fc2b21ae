' Handles taps on the customer screen's phone keypad, turning each button id into an edit of
' PhoneNumberText or into a request to add a customer. Digit buttons append only while the phone
' field is active, and backspace removes one character. The add button validates the number before
' calling LoadCustomer with id 0. Every path resets the phone colours, then raises the property
' change and a messenger notice, and exceptions are logged rather than thrown.
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Namespace ViewModels.CustomerInfo
Partial Public Class CustomerInfoViewModel
    Inherits BaseViewModel

    Private Async Sub PhoneNumberButtonClicked(phoneNumberButtonId As Integer)
        Try
            PhoneNumberBackground = "White"
            PhoneNumberForeground = "Black"
            Select Case phoneNumberButtonId
                Case CustomerInfo.ePhoneNumberButtonKeyboardId.addCustomer
                    If Len(Trim(PhoneNumberText)) = 0 Then
                        PhoneErrorVisible = True
                        WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.Text = "Enter the phone number to add a new customer", .BackgroundColor = "red", .TextColor = "white"})
                    ElseIf phoneNumberVerifyLength AndAlso Len(PosExtensions._customerInfo.CleanPhoneNumber(PhoneNumberText)) < phoneNumberRequiredLength Then
                        PhoneErrorVisible = True
                        WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.Text = "Enter a valid phone number to add a new customer. The required length is " & phoneNumberRequiredLength & " digits.", .BackgroundColor = "red", .TextColor = "white"})
                    Else
                        Await LoadCustomer(0)
                    End If
                Case CustomerInfo.ePhoneNumberButtonKeyboardId.pnBackspace
                    PhoneErrorVisible = False
                    ActiveElementName = "txtPhoneNumber"
                    ' Cleaning before trimming means the removed character comes from the
                    ' unformatted value, which is reformatted afterwards.
                    PhoneNumberText = PosExtensions._customerInfo.CleanPhoneNumber(PhoneNumberText)
                    If Not IsNothing(PhoneNumberText) AndAlso PhoneNumberText.Length > 0 Then
                        PhoneNumberText = Left(PhoneNumberText, PhoneNumberText.Length - 1)
                    End If
                    PhoneNumberText = PosExtensions._customerInfo.FormatPhoneCallerId(PhoneNumberText, Dataservice.PhoneFormatSettings)
                Case Else
                    PhoneErrorVisible = False
                    If ActiveElementName = "txtPhoneNumber" Then
                        ' The button id's text is appended, so id 7 adds "7" before the whole
                        ' value is reformatted.
                        PhoneNumberText += phoneNumberButtonId.ToString()
                        PhoneNumberText = PosExtensions._customerInfo.FormatPhoneCallerId(PhoneNumberText, Dataservice.PhoneFormatSettings)
                    End If
            End Select
            ' The notice and message are sent on every path, including the validation errors, so
            ' listeners always get the current text.
            OnPropertyChanged("PhoneNumberText")
            WeakReferenceMessenger.Default.Send(New MessengerCustomerInfo With {.MessageType = eMessengerCustomerInfo.PhoneNumberText})
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
End Class
End Namespace
