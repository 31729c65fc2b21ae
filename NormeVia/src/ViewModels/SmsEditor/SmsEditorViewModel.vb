' Backs an on-screen SMS editor where the user enters a recipient and a message through on-screen
' keyboards. The send action passes them, with the stored account settings, to an SMS sender, then
' hides the editor and saves a log entry. InitialSetup loads the settings into private fields at
' construction and again whenever a setup message arrives. SendSms reads those fields later, so
' sending relies on setup having finished.
Imports System.Windows.Input
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions
Imports SettingsHelpers

Namespace ViewModels.SmsEditor
Public Class SmsEditorViewModel
    Inherits BaseViewModel
    ' for now we carry these defaults in memory
    ' they may end up as user settings in the future
    Private fromNumber As String
    ''' <summary>
    ''' These credentials are filled by InitialSetup and passed unchanged to the sender in SendSms.
    ''' </summary>
    Private accountSid As String
    Private authToken As String
    Private smsSid As String


    Public Sub New()
        Try
            ' The messenger holds this registration weakly, so it does not keep the view model
            ' alive; each setup message reloads the settings and clears the message.
            WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(Me, Async Sub(r, x)
                                                                                             Await InitialSetup()
                                                                                         End Sub)

            ' The view supplies a string id as the command parameter, and MainButtonClicked
            ' dispatches on it.
            MainButtonCommand = New RelayCommand(Of Object)(Async Sub(x) Await MainButtonClicked(x))
            InitialSetup()

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private _MainButtonCommand As ICommand
    Public Property MainButtonCommand As ICommand
        Get
            Return _MainButtonCommand
        End Get
        Set(ByVal value As ICommand)
            ' Assigning the same command again raises no change notification.
            If Equals(_MainButtonCommand, value) Then
                Return
            End If
            _MainButtonCommand = value
            OnPropertyChanged(NameOf(Me.MainButtonCommand))
        End Set
    End Property

    Private _Message As String
    Public Property Message As String
        Get
            Return _Message
        End Get
        Set(ByVal value As String)
            ' Ordinal comparison counts only an exact character match as unchanged, so bindings
            ' are not told of updates that change nothing.
            If String.Equals(_Message, value, StringComparison.Ordinal) Then
                Return
            End If
            _Message = value
            OnPropertyChanged(NameOf(Me.Message))
        End Set
    End Property

    Private _ToNumber As String
    Public Property ToNumber As String
        Get
            Return _ToNumber
        End Get
        Set(ByVal value As String)
            If String.Equals(_ToNumber, value, StringComparison.Ordinal) Then
                Return
            End If
            _ToNumber = value
            OnPropertyChanged(NameOf(Me.ToNumber))
        End Set
    End Property

    Private _CountryCodeFormatted As String
    Public Property CountryCodeFormatted As String
        Get
            Return _CountryCodeFormatted
        End Get
        Set(ByVal value As String)
            If String.Equals(_CountryCodeFormatted, value, StringComparison.Ordinal) Then
                Return
            End If
            _CountryCodeFormatted = value
            OnPropertyChanged(NameOf(Me.CountryCodeFormatted))
        End Set
    End Property

    Public Async Function InitialSetup() As Task
        Try
            ' load the sms cloud settings
            Dim cc = Await GetStringSetting("TwilioCountryCode")
            ' The stored country code has no plus sign, so a setting of "1" gives "+1", which
            ' SendSms puts before the recipient number.
            CountryCodeFormatted = "+" & cc
            fromNumber = Await GetStringSetting("TwilioPhoneNumber")
            accountSid = Await GetStringSetting("TwilioAccountSid")
            authToken = Await GetStringSetting("TwilioAuthToken")

            Message = String.Empty

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function StartOver(toPhone As String) As Task
        Try
            ' Resets the editor for a new recipient; the body has no awaits, so it completes
            ' synchronously.
            Message = String.Empty
            ToNumber = toPhone

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function MainButtonClicked(id As String) As Task
        Try
            ' Matching uses the lowercased id, so "Send" and "SEND" both send; unknown ids do
            ' nothing, and a null id throws and is only logged.
            Select Case id.ToLower
                Case = "keyboardrecipient"
                    ShowKeyboard(eOnScreenKeyboardType.PhoneNumber, "ENTER THE SMS RECIPIENT MOBILE NUMBER", 50, String.Empty, ToNumber, 0, False)
                Case = "keyboardmessage"
                    ShowKeyboard(eOnScreenKeyboardType.Memo, "ENTER THE SMS MESSAGE", 320, String.Empty, Message, 0, False)
                Case = "send"
                    Await SendSms()
                Case = "cancel"
                    ServiceReferences.MainWindowRef.SmsEditorVisible = False
            End Select
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Private Async Function SendSms() As Task
        Try
            ' With country code "+1" and recipient "5550100", the destination is "+15550100".
            Dim response = Await Sms.SendTwilioSMS(
                CountryCodeFormatted & ToNumber,
                fromNumber,
                accountSid,
                authToken,
                Message)
            ' A response of "error" leaves the editor open and logs nothing; any other response is
            ' treated as the message id.
            Select Case response
                Case "error"
                Case Else
                    ' The editor is hidden before the log save, so if the save fails, the failure
                    ' only reaches the error log after the editor has closed.
                    ServiceReferences.MainWindowRef.SmsEditorVisible = False
                    ' save to the database for future reference
                    Await HttpClient.SaveSmsLog(New SmsLogInfo() With {.Phone = ToNumber,
                                               .Message = Message,
                                               .Sid = response,
                                               .TimeStamp = Now(),
                                               .UserId = CurrentUser.UserId})
            End Select

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class
End Namespace
