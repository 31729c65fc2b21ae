' The test adds an "ID CARD" method row, reloads the store's list from the service so the screen
' can find it, and presses the check's buttons through the commands its view binds. It then waits
' for order entry's current order to take the check's log.
Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' The age check before an age-restricted sale: a birth date old enough with a method lets the
''' check go on to the open order; a younger one can't continue.
''' </summary>
<Collection("Desktop")>
Public Class AgeVerificationViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function OldEnough_ContinuesWithTheCheckOnTheOrder_YoungerCannot() As Task
        Scalar("Insert Into AgeVerificationMethods (AgeVerificationMethod, ButtonPosition, ShowKeyboard) Values (@p0, 1, 0)", "ID CARD")
        Store.AgeVerificationMethods = (Await Service.Client.GetAgeVerificationMethods()).ToList()
        Dim method = Store.AgeVerificationMethods.Single(Function(x) x.AgeVerificationMethod1 = "ID CARD")
        Dim check = ServiceReferences.AgeVerificationRef()
        ' With 21 passed here, a birth date exactly 20 years back leaves Continue off, and one 30
        ' years back turns it on.
        check.StartOver(21)
        check.AgeVerificationMethodCommand.Execute(method.AgeVerificationMethodId)

        Dim twentyToday = Today.AddYears(-20)
        check.YearButtonClickedCommand.Execute(twentyToday.Year)
        check.MonthButtonClickedCommand.Execute(twentyToday.Month)
        check.DayOfMonthButtonClickedCommand.Execute(twentyToday.Day)
        Assert.False(check.ContinueButtonEnabled)

        check.YearButtonClickedCommand.Execute(twentyToday.Year - 10)
        Assert.True(check.ContinueButtonEnabled)
        Assert.Contains("ID CARD", check.CurrentSelectionText)
        check.MainButtonClickedCommand.Execute("CONTINUE")

        Await Until(Function() ServiceReferences.OrderEntryRef().CurrentOrderInfo.AgeVerificationLog Is check.AgeVerificationLog)
        ' The log records 30, the age worked out from the date now entered.
        Assert.Equal(30, check.AgeVerificationLog.AgeVerified)
    End Function

End Class
