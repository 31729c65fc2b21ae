' Checks which transaction buttons the settle bar shows and what the Payout button opens. The test
' seeds NoSale and Payout buttons, reloads Store.UiTransactionButtons and adds an Uber Eats entry.
' It then sets a user who is allowed payouts only. SetButtonTextAndVisibility must run before the
' list is read, and pressing Payout opens the payout screen for that user's drawer.
Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' The desktop settle bar's transaction buttons: the store's buttons that the user may use, each
''' opening its screen.
''' </summary>
<Collection("Desktop")>
Public Class TransactionButtonsViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function PayoutButton_IsOfferedByPermissionAndOpensThePayoutForTheUsersDrawer() As Task
        For Each button In {(PosExtensions.ButtonId.NoSale, "NO SALE"), (PosExtensions.ButtonId.Payout, "PAYOUT")}
            ' The Where Not Exists clause makes the insert a no-op when the button row already
            ' exists, so reruns leave one row per button.
            Scalar("Insert Into uiTransactionButtons (ButtonId, ButtonPosition, Description, ButtonCaption, Disable) Select @p0, @p0, @p1, @p1, 0 Where Not Exists (Select 1 From uiTransactionButtons Where ButtonId = @p0)", CInt(button.Item1), button.Item2)
        Next
        Store.UiTransactionButtons = (Await Service.Client.TransactionButtons()).ToList()
        ' The Uber Eats button, listed where the store has Uber Eats on.
        Store.UiTransactionButtons.Add(New uiTransactionButton With {.ButtonId = PosExtensions.ButtonId.UberEats})
        Store.CurrentUser = New User With {.UserId = 2, .CashDrawerAssignment = 1, .CurrentPermission = New Permission With {.AllowPayouts = True, .AllowNoSale = False, .AllowUberEats = False, .AllowOverride = False}}
        Dim bar = New TransactionButtonsViewModel()

        bar.SetButtonTextAndVisibility()
        ' NoSale and UberEats are dropped because the permission forbids them, leaving only
        ' Payout.
        Assert.Equal({CInt(PosExtensions.ButtonId.Payout)}, bar.TransactionButtons.Select(Function(x) x.ButtonId))

        bar.MainButtonCommand.Execute(PosExtensions.ButtonId.Payout)
        Await Until(Function() ServiceReferences.MainWindowRef().PayoutVisible)
        ' The payout carries the user's id, 2, and their CashDrawerAssignment, 1, as its drawer.
        Assert.Equal(2, ServiceReferences.PayoutRef().PayoutInfo.UserId)
        Assert.Equal(1, ServiceReferences.PayoutRef().PayoutInfo.CashDrawerId)
    End Function

End Class
