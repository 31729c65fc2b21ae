Imports DataService.Tests
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia

''' <summary>
''' The on-screen keyboard: keys make the text within its length, Enter hands it to the screen that
''' asked for it.
''' </summary>
<Collection("Desktop")>
Public Class OnScreenKeyboardViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function PayoutNote_IsTypedWithinItsLengthAndLandsOnThePayout() As Task
        ServiceReferences.PayoutRef().StartOver(1, 1)
        Dim keyboard = ServiceReferences.OnScreenKeyboardRef()
        keyboard.StartOver(eOnScreenKeyboardType.PayoutNotes, "PAYOUT NOTE", 4, "", "", 0, False)
        For Each key In {"I", "C", "E", "backspace", "E", "S", "X"}
            keyboard.KeyboardButtonClickedCommand.Execute(key)
        Next
        Await keyboard.KeyboardEnterClicked()

        Assert.Equal("ICES", ServiceReferences.PayoutRef().PayoutInfo.Notes)
    End Function

End Class
