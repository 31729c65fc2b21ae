' Tests the Repository's translated texts without a server. The Repository helper builds one
' TranslationsReference per language from the given rows, which UpdateTranslations and
' GetLocalTranslation then read. The tests check which row wins, the English fallbacks and when a
' reload is skipped. They also check that every writable TT_ property raises PropertyChanged with
' its own name.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports LormeTia
Imports NormeVia

''' <summary>
''' The rules of the Repository's screen texts that need no server: the texts of a language are
''' taken from its translation rows, with the English text where a row has no translation, and each
''' text announces its change under its own name, so a bound label refreshes.
''' </summary>
Public Class RepositoryTextsTests

    Private Shared Function Repository(ParamArray rows As (Language As Integer, English As String, Foreign As String)()) As Repository
        Dim references As New List(Of TranslationsReference)
        For Each row In rows
            ' Rows of the same language are gathered into one reference, so each language appears
            ' once in Translations.
            Dim reference = references.FirstOrDefault(Function(x) x.LanguageID = row.Language)
            If reference Is Nothing Then
                reference = New TranslationsReference With {.LanguageID = row.Language}
                references.Add(reference)
            End If
            reference.Transations.Add(New EnglishForeignTranslation With {.EnglishText = row.English, .ForeignText = row.Foreign})
        Next
        Return New Repository With {.Translations = references}
    End Function

    <Fact>
    Public Async Function UpdateTranslations_TakesTheLanguagesRow() As Task
        Dim repo = Repository((2, "LOGIN", "CONNEXION"), (2, "VOID ORDER", "ANNULER"), (3, "LOGIN", "ANMELDEN"))

        ' Only language 2's rows are used; the language 3 row for LOGIN is ignored.
        Await repo.UpdateTranslations(2, True)

        Assert.Equal("CONNEXION", repo.TT_LOGIN)
        Assert.Equal("ANNULER", repo.TT_VOIDORDER)
        Assert.Equal(2, repo.CurrentLanguageId)
    End Function

    <Fact>
    Public Async Function UpdateTranslations_FallsBackToEnglishThenToTheName() As Task
        ' LOGIN has an empty translation, ORDER TOTAL has a row only in language 3, and ORDERS has
        ' no row at all; the three give English, English and the text ORDERS.
        Dim repo = Repository((2, "LOGIN", ""), (3, "ORDER TOTAL", "GESAMT"))

        Await repo.UpdateTranslations(2, True)

        Assert.Equal("LOGIN", repo.TT_LOGIN)
        Assert.Equal("ORDER TOTAL", repo.TT_ORDERTOTAL)
        Assert.Equal("ORDERS", repo.TT_ORDERS)
    End Function

    <Fact>
    Public Async Function UpdateTranslations_SameLanguageIsKeptUnlessForced() As Task
        Dim repo = Repository((2, "LOGIN", "CONNEXION"))
        Await repo.UpdateTranslations(2, True)
        repo.TT_LOGIN = "CHANGED"

        ' Passing False with the current language leaves the texts as they are, so the manual
        ' change survives; True reloads them.
        Await repo.UpdateTranslations(2, False)
        Assert.Equal("CHANGED", repo.TT_LOGIN)

        Await repo.UpdateTranslations(2, True)
        Assert.Equal("CONNEXION", repo.TT_LOGIN)
    End Function

    <Fact>
    Public Sub EveryText_AnnouncesItsOwnName()
        Dim repo As New Repository
        Dim announced As New List(Of String)
        AddHandler CType(repo, INotifyPropertyChanged).PropertyChanged, Sub(s, e) announced.Add(e.PropertyName)
        Dim wrong As New List(Of String)
        ' Mismatches are collected rather than asserted one by one, so a single failure lists
        ' every property that raised no event, another name, or more than one.
        For Each prop In GetType(IRepository).GetProperties.Where(Function(x) x.Name.StartsWith("TT_") AndAlso x.CanWrite)
            announced.Clear()
            prop.SetValue(repo, "text of " & prop.Name)
            If Not announced.SequenceEqual({prop.Name}) Then wrong.Add(prop.Name & " -> " & String.Join(",", announced))
        Next
        Assert.Empty(wrong)
    End Sub

    <Fact>
    Public Async Function GetLocalTranslation_BlankTranslationGivesEnglish() As Task
        ' A translation of a single space counts as blank, and language 0 gives back the English
        ' text.
        Dim repo = Repository((4, "NO SALE", " "), (4, "DRAWER OPEN", "TIROIR OUVERT"))

        Assert.Equal("NO SALE", Await repo.GetLocalTranslation("NO SALE", 4))
        Assert.Equal("TIROIR OUVERT", Await repo.GetLocalTranslation("DRAWER OPEN", 4))
        Assert.Equal("DRAWER OPEN", Await repo.GetLocalTranslation("DRAWER OPEN", 0))
    End Function

End Class
