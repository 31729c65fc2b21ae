Imports CommunityToolkit.Mvvm.Messaging
Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' Call-center messages at the till, driven through the commands that its view binds.
''' </summary>
<Collection("Desktop")>
Public Class CallCenterMessagesViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function MessageRead_ArchivesItAndSaysSo() As Task
        Scalar("Insert Into StoreMessages (UserName, Message, IsRead, TimeDateStamp) Values (@p0, @p1, 0, GetDate())", "call center", "Two large pizzas for 7pm")
        Dim id = CInt(Scalar("Select Id From StoreMessages Where Message = @p0", "Two large pizzas for 7pm"))
        Dim notice As NotificationMessageInfo = Nothing
        Dim receiver As New Object
        WeakReferenceMessenger.Default.Register(Of NotificationMessageInfo)(receiver, Sub(r, m) notice = m)
        Try
            Dim messages = New CallCenterMessagesViewModel()
            messages.MessageReadCommand.Execute(id)
            Await Until(Function() notice IsNot Nothing)
        Finally
            WeakReferenceMessenger.Default.UnregisterAll(receiver)
        End Try

        Assert.Equal("Message Archived", notice.Message)
        ' The view model doesn't wait for the service: the archive lands a moment later.
        Await Until(Function() CBool(Scalar("Select IsRead From StoreMessages Where Id = @p0", id)))
        Assert.DoesNotContain(Await Service.Client.GetStoreMessagesAtPos(), Function(x) x.Id = id)
    End Function

End Class
