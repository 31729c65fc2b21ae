' Sends a message from the current user to user 2 through the view model's bound commands. It then
' switches Store.CurrentUser to 2 and, with the same view model, refreshes, reads and deletes the
' message. Execute does not return the command's work, so each step waits on the visible state
' before going on, and the database is checked with Scalar.
Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' Employee messages, driven through the commands that its view binds, against the data service.
''' </summary>
<Collection("Desktop")>
Public Class EmployeeMessagesViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function SentMessage_ReachesTheRecipientWhoReadsAndDeletesIt() As Task
        Dim mail = Await Open(Function() New EmployeeMessagesViewModel())
        Await mail.StartOver()
        mail.MainButtonCommand.Execute("COMPOSE")
        mail.SetMessageSubject("Stock")
        mail.SetMessageBody("Count the freezer")
        mail.RecipientSelectedCommand.Execute(2)
        mail.MainButtonCommand.Execute("SENDMAIL")
        Await Until(Function() Not mail.MessageComposeVisible)

        ' With user 2 current, the refreshed list must hold the message, and its SenderID shows it
        ' came from user 1.
        Store.CurrentUser = New User With {.UserId = 2}
        mail.MainButtonCommand.Execute("REFRESH")
        Await Until(Function() mail.MessagesList.Any(Function(x) x.MessageSubject = "Stock"))
        Dim message = mail.MessagesList.Single(Function(x) x.MessageSubject = "Stock")
        Assert.Equal(1, message.SenderID)

        mail.ReadMessageCommand.Execute(message.MessageID)
        Await Until(Function() mail.MessageReadVisible)
        Assert.True(CBool(Scalar("Select MessageRead From Messages Where MessageId = @p0", message.MessageID)))

        mail.DeleteMessageCommand.Execute(message.MessageID)
        ' The delete is only completed by CONFIRMDELETE, after which both the list and the
        ' Messages row must lose it.
        mail.MainButtonCommand.Execute("CONFIRMDELETE")
        Await Until(Function() Not mail.MessagesList.Any(Function(x) x.MessageID = message.MessageID))
        Assert.Equal(0, CInt(Scalar("Select Count(*) From Messages Where MessageId = @p0", message.MessageID)))
    End Function

End Class
