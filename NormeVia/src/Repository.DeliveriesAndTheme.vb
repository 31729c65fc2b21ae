' Pulls delivery, theme, title-bar and address lookup data from the HTTP client into the
' repository, and builds a local age-verification choice list. The theme and title-bar loaders
' store their result and then broadcast an AppThemeUpdatedBaseViewModelMessage so listening view
' models refresh. Every method catches its own exceptions and logs them; the list-returning
' functions return Nothing on failure, and the others leave the existing property value untouched.
Imports LormeTia
Imports LormeTia.PartialClasses
Imports LormeTia.StandardMessages
Imports CloudClient
Imports CommunityToolkit.Mvvm.Messaging
Imports HttpClientAPI
Imports MobileEntities
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports PosExtensionsStandard
Imports SettingsHelpers
Imports System.ComponentModel
Imports System.Net.Http
Imports System.Net.Http.Headers

Partial Public Class Repository
    Implements INotifyPropertyChanged, IRepository

#Region "Delivery_Properties"
#End Region

#Region "Lookup_Lists"
    ''' <summary>
    ''' Reads the VAT flag, the alert interval and four translations one after another before the
    ''' single HTTP call, so any failed lookup logs the error and returns Nothing to the caller.
    ''' </summary>
    Public Async Function UnsentDeliveriesList() As Task(Of List(Of OpenDelivery)) Implements IRepository.UnsentDeliveriesList
        Try
            Dim vatTax = Await Me.GetBooleanSetting("VatTax")

            Dim timerInterval As Double = Await Me.GetNumericSetting("DeliveryAlertMinutes")

            Dim deliveryLocalTranslation = Await Me.GetLocalTranslation("Due", 99)

            Dim orderLocalTranslation = Await Me.GetLocalTranslation("Order", 99)

            Dim hoursLocalTranslation = Await Me.GetLocalTranslation("Hours", 99)

            Dim daysLocalTranslation = Await Me.GetLocalTranslation("Days", 99)

            ' CInt rounds the numeric setting to the nearest integer, with halves going to the
            ' even number, so 7.6 becomes 8 and 2.5 becomes 2.
            Dim unsentDeliveries = Await HttpClient.UnsentDeliveriesList(vatTax, CInt(timerInterval), deliveryLocalTranslation,
                orderLocalTranslation, hoursLocalTranslation, daysLocalTranslation, DeliveryMapSettings.DeliveryMapDistanceLimit)

            Return New List(Of OpenDelivery)(unsentDeliveries)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "UnsentDeliveriesList")
            Return Nothing
        End Try
    End Function

    Private Async Function GetAppTheme() As Task
        Try
            AppTheme = Await HttpClient.GetAppTheme()

            ' The message is sent only after the assignment succeeds, so a failed fetch raises no
            ' refresh.
            WeakReferenceMessenger.Default.Send(New AppThemeUpdatedBaseViewModelMessage())
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetAppTheme")
        End Try
    End Function

    Private Async Function GetTitleBar() As Task
        Try
            TitleBar = Await HttpClient.GetTitleBar()

            ' Uses the same message type as the theme loader, so subscribers cannot tell which of
            ' the two changed.
            WeakReferenceMessenger.Default.Send(New AppThemeUpdatedBaseViewModelMessage())
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetTitleBar")
        End Try
    End Function

    Private Async Function GetStreets() As Task Implements IRepository.GetStreets
        Try
            Dim streets = Await HttpClient.GetStreets()

            ' If the client returns Nothing, the List constructor throws and the exception is
            ' logged, so StreetsList keeps its previous contents.
            StreetsList = New List(Of String)(streets)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetStreets")
        End Try

    End Function

    Private Async Function GetAgeVerificationValueList() As Task(Of List(Of DescriptionIntegerValuePair))
        Try
            Dim warrantyList = New List(Of DescriptionIntegerValuePair)()

            ' Entry zero means no check is needed; the loop then adds ages 12 through 30, giving
            ' 20 entries in total.
            Dim dnr = New DescriptionIntegerValuePair()
            dnr.Description = Await TranslationService.Translate("Not Required", 0)
            dnr.Value = 0
            warrantyList.Add(dnr)

            For [New] As Integer = 12 To 30
                warrantyList.Add(New DescriptionIntegerValuePair() With {.Description = CStr([New]), .Value = [New]})
            Next

            Return warrantyList
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetAgeVerificationValueList")
            Return Nothing
        End Try
    End Function

    Private Async Function GetCities() As Task Implements IRepository.GetCities
        Try
            Dim cities = Await HttpClient.GetCities()

            CitiesList = New List(Of String)(cities)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetCities")
        End Try
    End Function
#End Region
End Class
