Imports PosExtensions

''' <summary>
''' The seating chart stencils: the vertical rounded rectangle is drawn alone, with no stray shapes
''' that would widen its bounds when it is scaled into its box.
''' </summary>
Partial Public Class StoreDatabaseTests

    <Fact>
    Public Sub VerticalRoundedRectangleStencilIsTheRectangleAlone()
        Dim paths = Stencils.StencilFromKey("VerticalRectangleRounded")
        Assert.Equal(1, paths.Count)
        Assert.StartsWith("M 759.5,34L 759.5,152", paths(0))
    End Sub

End Class
