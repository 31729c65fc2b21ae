' Each test calls WordFilters.ApplyWordFilter with a list of search and replace pairs and compares
' the returned text.
Imports LormeTia
Imports PosExtensions

''' <summary>
''' The word filter that cleans text typed into orders and messages.
''' </summary>
Public Class WordFilterTests

    <Fact>
    Public Sub ReplacesEveryMatchWithoutRegardToCase()
        Dim filters = New List(Of WordFilter) From {New WordFilter With {.SearchText = "darn", .ReplaceText = "d***"}}
        Assert.Equal("d*** it, d*** good", WordFilters.ApplyWordFilter("Darn it, darn good", filters))
    End Sub

    <Fact>
    Public Sub EmptyReplacementBecomesXxxAndSearchTextIsLiteral()
        Dim filters = New List(Of WordFilter) From {
            New WordFilter With {.SearchText = "a.b", .ReplaceText = ""},
            New WordFilter With {.SearchText = "cost", .ReplaceText = "$1"}}
        ' The dot in a.b is not a wildcard, so axb is left untouched, and $1 is inserted as
        ' written rather than as a group reference.
        Assert.Equal("XXX axb $1", WordFilters.ApplyWordFilter("a.b axb cost", filters))
    End Sub

    <Fact>
    Public Sub NothingGivesAnEmptyString()
        Assert.Equal(String.Empty, WordFilters.ApplyWordFilter(Nothing, New List(Of WordFilter)))
    End Sub

End Class
