Imports CommunityToolkit.Mvvm.DependencyInjection
Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' The on-screen number pad: keys make the amount, Continue hands it to the Uber Eats price
''' adjustment that asked for it.
''' </summary>
<Collection("Desktop")>
Public Class OnScreenNumberPadViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function UberEatsPriceAdjustment_TakesTheTypedAmount() As Task
        Dim pad = Await Open(Function() New OnScreenNumberPadViewModel())
        pad.StartOver(Enums.OnScreenNumberPadType.AdjustUberEatsPrice, "ADJUST PRICE", 100, 0, False)
        For Each key In {"1", "2", "9", "backspace", ".", "5", "continue"}
            pad.NumberPadCommand.Execute(key)
        Next

        Assert.Equal("12.5", Ioc.Default.GetRequiredService(Of UberEatsViewModel)().UberEatsAdjustPriceAmount)
    End Function

End Class
