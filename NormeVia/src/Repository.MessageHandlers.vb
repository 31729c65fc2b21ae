' Routes startup steps and incoming messages to the repository's async loaders, and exposes three
' value lists as synchronous properties. The handlers are Async Sub, so whoever invokes them gets
' control back at the first Await and cannot await completion or catch their exceptions. Each
' property blocks its caller until its loader finishes.
Option Strict On
Imports LormeTia
Imports System.ComponentModel

Partial Public Class Repository
    Implements IRepository, INotifyPropertyChanged

    Private Async Sub SetSeatingCharts()
        Await GetSeatingCharts()
    End Sub

    ''' <summary>
    ''' The title bar is requested only after GetAppTheme has completed, since the two Awaits run in
    ''' sequence.
    ''' </summary>
    Private Async Sub SetStylesAndTranslations()
        Await GetAppTheme()
        Await GetTitleBar()
    End Sub

    Private Async Function IsInitialSetupRequired() As Task(Of Boolean)
        Return Await InitialSetupRequired()
    End Function

    Public Async Function InitialSetup() As Task(Of Boolean)
        Return Await InitialSetup(True)
    End Function

    ''' <summary>
    ''' The handler takes a sender and a typed message, and passes only the message's User on.
    ''' </summary>
    Private Async Sub UserLoggedIn(Sender As Object, LoggedInMsg As UserLoggedInMessage)
        Await SetUserAndPermissions(LoggedInMsg.User)
    End Sub

    Private Async Sub UserPermissionUpdated(Sender As Object, PermissionMsg As UserPermissionUpdatedMessage)
        Await UserPermissionUpdated(PermissionMsg.UserId)
    End Sub

    Private Async Sub UpdateUserCashAssignment(sender As Object, cashMsg As UpdateUserCashDrawerMessage)
        Await UpdateUserCashDrawerAssignment()
    End Sub

    Private Async Sub TranslationsUpdateRequested(sender As Object, translationsMsg As UpdateTranslationsMessage)
        Await UpdateTranslations(translationsMsg.LanguageId, False)
    End Sub

    Public ReadOnly Property RegularMenuCategoriesValueList As List(Of DescriptionIntegerValuePair) Implements IRepository.RegularMenuCategoriesValueList
        Get
            ' Task.Run starts the loader on a thread-pool thread, so its Awaits need not resume on
            ' the caller's context while .Result holds that caller blocked. A loader failure
            ' surfaces as an AggregateException here.
            Return Task.Run(Async Function() As Task(Of List(Of DescriptionIntegerValuePair))
                                Return Await GetRegularMenuCategoriesValueList()
                            End Function).Result
        End Get
    End Property

    Public ReadOnly Property BarMenuCategoriesValueList As List(Of DescriptionIntegerValuePair) Implements IRepository.BarMenuCategoriesValueList
        Get
            Return Task.Run(Async Function() As Task(Of List(Of DescriptionIntegerValuePair))
                                Return Await GetBarMenuCategoriesValueList()
                            End Function).Result
        End Get
    End Property

    Public ReadOnly Property TaxRatesValueList As List(Of DescriptionIntegerValuePair) Implements IRepository.TaxRatesValueList
        Get
            Return Task.Run(Async Function() As Task(Of List(Of DescriptionIntegerValuePair))
                                Return Await GetTaxRatesValueList()
                            End Function).Result
        End Get
    End Property
End Class
