Imports DataService.Tests
Imports LormeTia
Imports NormeVia
Imports NormeVia.ViewModels.CustomerInfo

''' <summary>
''' A text to a customer: the customer screen's SMS button opens the SMS editor on the
''' customer's number, whose Send goes through the Twilio package to Twilio's stand-in
''' (stubs/TwilioGoogle, which the setting WELSANEX_TWILIO_URL points at) and is logged with its SID.
''' </summary>
<Collection("Desktop")>
Public Class SmsEditorViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function Send_ReachesTwilioAndIsLoggedWithItsSid() As Task
        Dim port = FreePort()
        Dim sent = IO.Path.Combine(Service.Folder, "Sent")
        Dim twilio = Global.TwilioGoogle.TwilioGoogleService.Build({"--TwilioGoogle:Port=" & port, "--TwilioGoogle:SentFolder=" & sent})
        Await twilio.StartAsync()
        Dim urlBefore = Environment.GetEnvironmentVariable("WELSANEX_TWILIO_URL")
        Environment.SetEnvironmentVariable("WELSANEX_TWILIO_URL", "http://127.0.0.1:" & port & "/")
        Try
            For Each setting In {({"TwilioAccountSid", "AC0123456789abcdef0123456789abcdef"}), ({"TwilioAuthToken", "secret"}), ({"TwilioPhoneNumber", "+15550001111"})}
                Scalar("Update LocationSettingsStrings Set SettingValue = @p0 Where SettingKey = @p1", setting(1), setting(0))
            Next
            Dim saved = Await Service.Client.SaveCustomer(New Customer With {.FirstName = "Tex", .LastName = "Ter", .PhoneNumber = "5552468000", .TaxExempt = False, .CustomerSince = Now})
            Dim detail = Await Service.Client.SaveCustomerDetail(New CustomerDetail With {.CustomerId = saved.CustomerId, .Street = "7 King St"})
            Dim customer = Await Open(Function() New CustomerInfoViewModel())
            Await customer.LoadCustomer(detail.CustomerDetailsId, False)
            Dim editor = ServiceReferences.SmsEditorRef()
            ' The editor reads the store's Twilio settings when the start tells it to.
            Await editor.InitialSetup()

            customer.MainButtonCommand.Execute("smsprimary")
            Await Until(Function() ServiceReferences.MainWindowRef().SmsEditorVisible)
            Assert.Equal(customer.PhoneNumberText, editor.ToNumber)
            ' What the on-screen keyboard hands back for the message.
            editor.Message = "Your order is on its way"
            editor.MainButtonCommand.Execute("send")
            Await Until(Function() CInt(Scalar("Select Count(*) From SmsLog Where Phone = @p0", editor.ToNumber)) = 1)
            Assert.False(ServiceReferences.MainWindowRef().SmsEditorVisible)

            Dim sid = CStr(Scalar("Select Sid From SmsLog Where Phone = @p0 And Message = @p1", editor.ToNumber, "Your order is on its way"))
            Assert.Matches("^SM[0-9a-f]{32}$", sid)
            Dim text = IO.File.ReadAllText(IO.Path.Combine(sent, "Sms_" & sid & ".txt"))
            Assert.Contains("To: +1" & editor.ToNumber, text)
            Assert.Contains("From: +15550001111", text)
            Assert.Contains("Your order is on its way", text)
        Finally
            Environment.SetEnvironmentVariable("WELSANEX_TWILIO_URL", urlBefore)
            twilio.StopAsync().Wait()
        End Try
    End Function

End Class
