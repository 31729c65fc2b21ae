Imports LormeTia
Imports PosExtensions

''' <summary>
''' Translations on the store database: a language is read by its id, a label
''' ending in a colon finds its translation, and auto-fill copies a real translation of the same
''' English text.
''' </summary>
Partial Public Class StoreDatabaseTests

    Private Shared Async Function AddForeignText(englishText As String, screenId As Integer, fill As Action(Of ForeignLanguage)) As Task(Of Integer)
        Using db As New AppDBContext()
            Dim row As New ForeignLanguage With {.EnglishText = englishText, .ScreenID = screenId}
            fill(row)
            db.ForeignLanguages.Add(row)
            Await db.SaveChangesAsync()
            Return row.ForeignLanguageId
        End Using
    End Function

    <Fact>
    Public Async Function LanguageByIdReadsTheSeededLanguage() As Task
        Dim english = Await _translations.GetLanguageByID(1)
        Assert.NotNull(english)
        Assert.Equal("English", english.LanguageName)
    End Function

    <Fact>
    Public Async Function LabelEndingInAColonFindsItsTranslation() As Task
        Await AddForeignText("H7 TABLE LABEL", 0, Sub(x) x.Language2 = "ETIQUETA H7")
        Dim preferencesBefore = Environment.GetEnvironmentVariable("WELSANEX_PREFERENCES")
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".json")
        Environment.SetEnvironmentVariable("WELSANEX_PREFERENCES", file)
        Try
            Xamarin.Essentials.Preferences.Set("DefaultLanguageId", "2")
            Assert.Equal("ETIQUETA H7:", Await _translations.TranStr(Enums.eScreenID.pos, "H7 TABLE LABEL:"))
        Finally
            Environment.SetEnvironmentVariable("WELSANEX_PREFERENCES", preferencesBefore)
            IO.File.Delete(file)
        End Try
    End Function

    <Fact>
    Public Async Function AutoFillCopiesTheTranslationOfTheSameText() As Task
        ' An empty row of the same text comes first, and so does a text that LIKE would match.
        Dim emptyTarget = Await AddForeignText("H7 EMPTY CELL", 1, Sub(x) x.Language25 = "")
        Await AddForeignText("H7 EMPTY CELL", 2, Sub(x) x.Language25 = "CELDA H7")
        Await AddForeignText("H7 50 PERCENT OFF", 1, Sub(x) x.Language25 = "OTRO H7")
        Dim percentTarget = Await AddForeignText("H7 50% OFF", 1, Sub(x) x.Language25 = Nothing)
        Await AddForeignText("H7 50% OFF", 2, Sub(x) x.Language25 = "CINCUENTA H7")

        Assert.True(Await _translations.AutoFillTranslations(25))

        Using db As New AppDBContext()
            Assert.Equal("CELDA H7", db.ForeignLanguages.Single(Function(x) x.ForeignLanguageId = emptyTarget).Language25)
            Assert.Equal("CINCUENTA H7", db.ForeignLanguages.Single(Function(x) x.ForeignLanguageId = percentTarget).Language25)
        End Using
    End Function

    <Fact>
    Public Async Function PermissionsCountIsTheNumberOfTheUsersJobs() As Task
        ' Sam has two jobs in the seed; no user has the id 9999.
        Assert.Equal(2, Await _userAndPermissionsClasses.UserPermissionsCount(2))
        Assert.Equal(0, Await _userAndPermissionsClasses.UserPermissionsCount(9999))
    End Function

End Class
