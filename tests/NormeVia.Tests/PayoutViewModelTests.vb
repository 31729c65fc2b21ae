' Runs a cash payout through the payout screen against the running data service. With print
' confirmation switched on, the test picks a reason and the only recipient, types an amount and
' saves. It then reads the printed report and compares cash in drawer one before and after.
Imports DataService.Tests
Imports NormeVia

''' <summary>
''' A cash payout through the payout screen's commands: saved against the drawer and printed.
''' </summary>
<Collection("Desktop")>
Public Class PayoutViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function Payout_IsSavedAgainstTheDrawerAndPrinted() As Task
        Await Service.Client.SaveBoolean("PrintPayoutConfirmation", True)
        Dim before = Await CashInDrawerOne()
        Dim payout = Await Open(Function() New PayoutViewModel())
        payout.StartOver(1, 1)

        payout.PayoutReasonCommand.Execute(payout.PayoutReasons.Single(Function(x) x.PaidOutReason1 = "Repairs").PaidOutReasonId)
        payout.PayoutRecipientCommand.Execute(payout.PayoutRecipients.Single().PaidOutVendorId)
        ' The keys 1, 2, 0, 0 make an amount of 12, which the report and the drawer's drop are
        ' both checked against.
        For Each key In {"1", "2", "0", "0"}
            payout.MainButtonClickedCommand.Execute(key)
        Next
        Await Until(Function() payout.SavePayoutButtonEnabled)
        payout.MainButtonClickedCommand.Execute("100")

        Dim report = Await Printed("cash payout report")
        Assert.Contains("Repairs", report)
        Assert.Contains("Local Market", report)
        Assert.Contains(FormatCurrency(12), report)
        Assert.Equal(before - 12, Await CashInDrawerOne(), 2)
    End Function

End Class
