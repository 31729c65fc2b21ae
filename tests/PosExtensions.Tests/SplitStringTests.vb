Imports PosExtensions

''' <summary>
''' The helper that turns table, column and enum names into descriptive captions.
''' </summary>
Public Class SplitStringTests

    <Theory>
    <InlineData("IdleTimeout", "Idle Timeout")>
    <InlineData("PLU2", "PLU 2")>
    <InlineData("AddressBookID", "Address Book ID")>
    Public Sub NamesSplitIntoWords(name As String, caption As String)
        Assert.Equal(caption, mSplitString.SplitString(name))
    End Sub

End Class
