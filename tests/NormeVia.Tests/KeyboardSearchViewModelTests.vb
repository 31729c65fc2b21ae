Imports DataService.Tests
Imports LormeTia
Imports NormeVia

''' <summary>
''' The on-screen keyboard's search: keys, space and backspace build the search, under the hint of
''' what is searched.
''' </summary>
<Collection("Desktop")>
Public Class KeyboardSearchViewModelTests
    Inherits DesktopStore

    Public Sub New(service As RunningDataService)
        MyBase.New(service)
    End Sub

    <Fact>
    Public Async Function Keys_BuildTheSearch_UnderTheHintOfWhatIsSearched() As Task
        Dim search = Await Open(Function() New KeyboardSearchViewModel())
        search.SetSearchType(Enums.KeyboardSearchType.Customers)

        For Each key In {"M", "A", "I", "N", "X", "BackSpace", "space", "S", "t"}
            search.KeyboardCommand.Execute(key)
        Next

        Assert.Equal("MAIN St", search.SearchQuery)
        Assert.Equal(search.TT_FILTERBYNAMEADDRESSORPHONE, search.SearchToolTip)
        Assert.NotEqual(search.TT_ENTERANYPARTOFTHEITEMNAME, search.SearchToolTip)
    End Function

End Class
