' Checks the manager override against the running data service. User 2 is made current, and a PIN
' is typed and submitted on the override pad after each StartOver. The shared store's override
' value, the pad's error flag and the PermissionOverridesLog rows then show each grant and denial.
Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' The manager override: a PIN typed on its pad grants a permission that the user lacks only when
''' that user's permissions hold it, and each try is logged.
''' </summary>
<Collection("Desktop")>
Public Class PermissionOverrideViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    ''' <summary>
    ''' Sends each digit as an integer and waits until the pad text holds the whole PIN. It then
    ''' awaits the submit with 100 through IAsyncRelayCommand, so the check and its log row are done
    ''' before the caller asserts.
    ''' </summary>
    Private Shared Async Function TypePin(screen As PermissionOverrideViewModel, pin As String) As Task
        For Each digit In pin
            screen.NumberPadLoginButtonCommand.Execute(CInt(CStr(digit)))
        Next
        Await Until(Function() screen.NumberPadText = pin)
        Await CType(screen.NumberPadLoginButtonCommand, CommunityToolkit.Mvvm.Input.IAsyncRelayCommand).ExecuteAsync(100)
    End Function

    <Fact>
    Public Async Function ManagerPinGrants_ServerPinIsDenied_BothLogged() As Task
        Store.CurrentUser = New User With {.UserId = 2}
        Dim screen = New PermissionOverrideViewModel()

        Await screen.StartOver("AllowPayouts")
        Await TypePin(screen, "5678")
        Assert.False(Store.PermissionOverrideValue)
        Assert.True(screen.NumberPadLoginErrorVisible)

        Await screen.StartOver("AllowPayouts")
        Await TypePin(screen, "1234")
        Assert.True(Store.PermissionOverrideValue)

        Assert.Equal(1, CInt(Scalar("Select Count(*) From PermissionOverridesLog Where PermissionName = 'AllowPayouts' And OverrideUserId = 1 And IsGranted = 1 And UserId = 2")))
        Assert.Equal(1, CInt(Scalar("Select Count(*) From PermissionOverridesLog Where PermissionName = 'AllowPayouts' And OverrideUserId = 2 And IsGranted = 0")))
    End Function

End Class
