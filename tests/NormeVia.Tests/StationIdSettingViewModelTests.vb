Imports NormeVia

''' <summary>
''' The station id picker of a desktop station: ids 1-20 are offered and the one tapped is chosen.
''' </summary>
Public Class StationIdSettingViewModelTests

    <Fact>
    Public Sub StationIds_OneToTwenty_TheTappedOneIsChosen()
        Dim picker = New StationIdSettingViewModel()
        Assert.Equal(Enumerable.Range(1, 20), picker.IdList.Select(Function(x) x.Value))

        picker.StationIdButtonCommand.Execute(7)

        Assert.Equal(7, picker.SelectedId)
    End Sub

End Class
