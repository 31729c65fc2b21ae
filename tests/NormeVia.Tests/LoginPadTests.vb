Imports CommunityToolkit.Mvvm.DependencyInjection
Imports LormeTia
Imports NormeVia

''' <summary>
''' The login pad's rules that need no server: digits make the PIN (at most 7, shown starred),
''' 99 clears it, an entry that is no number is refused in the user's language before any request,
''' and a method button shows only its own panel with a clean entry.
''' </summary>
Public Class LoginPadTests

    Private Class Services
        Implements IServiceProvider
        Public Repository As IRepository
        ' The screens that the view models reach through ServiceReferences, made once each when asked.
        Private ReadOnly Screens As New Collections.Concurrent.ConcurrentDictionary(Of Type, Object)
        Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
            If serviceType Is GetType(IRepository) Then Return Repository
            If Not GetType(ViewModels.Base.BaseViewModel).IsAssignableFrom(serviceType) Then Return Nothing
            Return Screens.GetOrAdd(serviceType, Function(t) Activator.CreateInstance(t))
        End Function
    End Class

    ''' <summary>
    ''' Ioc.Default takes its services once per process, so every test shares this French store.
    ''' </summary>
    Private Shared ReadOnly French As New Lazy(Of Repository)(
        Function()
            Dim reference As New TranslationsReference With {.LanguageID = 2}
            For Each pair In {({"INVALID", "INVALIDE"}), ({"LOGIN ID", "IDENTIFIANT"}), ({"USERNAME", "UTILISATEUR"}), ({"LOGIN", "CONNEXION"})}
                reference.Transations.Add(New EnglishForeignTranslation With {.EnglishText = pair(0), .ForeignText = pair(1)})
            Next
            Dim repo As New Repository(New HttpClientAPI.Repository("")) With {.Translations = New List(Of TranslationsReference) From {reference}}
            repo.UpdateTranslations(2, True).Wait()
            Ioc.Default.ConfigureServices(New Services With {.Repository = repo})
            Return repo
        End Function)

    Private Shared Function Pad() As LoginViewModel
        Dim unused = French.Value
        Return New LoginViewModel()
    End Function

    <Fact>
    Public Async Function Digits_MakeAStarredPinOfAtMostSeven() As Task
        Dim login = Pad()
        For digit = 1 To 9
            Await login.NumberPadLoginButtonClicked(digit)
        Next

        Assert.Equal("1234567", login.NumberPadText)
        Assert.Equal("●●●●●●●", login.NumberPadTextStarred)

        Await login.NumberPadLoginButtonClicked(99)
        Assert.Equal("", login.NumberPadText)
        Assert.Equal("", login.NumberPadTextStarred)
    End Function

    <Fact>
    Public Async Function EmptyPin_IsRefusedInTheUsersLanguage_UntilTheNextPress() As Task
        Dim login = Pad()

        Await login.NumberPadLoginButtonClicked(100)

        Assert.True(login.NumberPadLoginErrorVisible)
        Assert.Equal("INVALIDE IDENTIFIANT", login.NumberPadLoginErrorText)

        Await login.NumberPadLoginButtonClicked(4)
        Assert.False(login.NumberPadLoginErrorVisible)
        Assert.Equal("4", login.NumberPadText)
    End Function

    <Fact>
    Public Async Function MethodButton_ShowsOnlyItsPanel_WithTheEntryCleared() As Task
        Dim login = Pad()
        Await login.NumberPadLoginButtonClicked(201)
        Await login.NumberPadLoginButtonClicked(7)

        Await login.NumberPadLoginButtonClicked(203)

        Assert.Equal(3, login.CurrentLoginMethod)
        Assert.True(login.KeyboardVisible)
        Assert.False(login.NumberPadVisible)
        Assert.Equal("", login.NumberPadText)
        Assert.Equal("UTILISATEUR CONNEXION", login.HeaderText)
    End Function

End Class
