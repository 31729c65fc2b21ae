' Loads reference data for the repository through the cloud client: translations for the languages
' of loaded users plus the default language, the permission list and its mappings, and order
' types. GetTranslations fetches translations and then forces UpdateTranslations to the default
' language, which fills each writable TT_ string property of IRepository and broadcasts a refresh
' message. GetPermissionsMap names each mapping from PermissionsListAll, so GetPermissionsList has
' to run before it. Each method logs exceptions instead of passing them to the caller.
Imports LormeTia
Imports CloudClient
Imports PosExtensions
Imports SettingsHelpers

Partial Public Class Repository
#Region "Partial Functions - Full Language Translation Dictionary per Organization"

    Private Async Function GetTranslations() As Task
        Try
            ' Get full translation dictionary
            LanguagesInUse = New List(Of Integer?)(Users.Select(Function(x) x.LanguageId).Distinct.ToList)
            ' also make sure default language is in dictionary  
            If Not LanguagesInUse.Contains(PosExtensions._translations.GetDefaultLanguageID) Then LanguagesInUse.Add(PosExtensions._translations.GetDefaultLanguageID)
            ' Builds the id list with a trailing comma, so ids 1 and 3 give "1,3,".
            Dim str As String = ""
            For Each id In LanguagesInUse
                str = str & id & ","
            Next
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
            ' Translations is replaced only when the fetch succeeds; a failure goes to the log and
            ' skips the update below.
            Translations = New List(Of TranslationsReference)(Await HttpClient.GetTranslations(str))
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
            Dim defaultLanguageId = PosExtensions._translations.GetDefaultLanguageID()
            ' Forced, so the texts are applied even when CurrentLanguageId already equals the
            ' default language.
            Await UpdateTranslations(defaultLanguageId, True)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Sets every TT_ text to the given language: the translation whose English text, written
    ''' without spaces or signs, names the property; its English text where the language has none;
    ''' the name itself where no row has it. Unless forced, the language in use is not set again.
    ''' </summary>
    Public Async Function UpdateTranslations(userLanguageId As Integer, forceUpdate As Boolean) As Task Implements IRepository.UpdateTranslations
        Try
            ' Without forcing, choosing the language already in use is skipped and leaves the
            ' current texts as they are.
            If Not forceUpdate AndAlso userLanguageId = CurrentLanguageId Then Return
            ' Uppercases and keeps only letters and digits, so "In-Store Only" becomes
            ' "INSTOREONLY"; a null text gives an empty key.
            Dim keyOf = Function(text As String) New String(If(text, String.Empty).ToUpper.Where(Function(c) Char.IsLetterOrDigit(c)).ToArray)
            Dim texts As New Dictionary(Of String, String)
            Dim all = If(Translations, New List(Of TranslationsReference))
            ' Seeds every key with its English text from all languages, so a language missing a
            ' row still falls back to English; a later duplicate key overwrites an earlier one.
            For Each tran In all.Where(Function(x) x.Transations IsNot Nothing).SelectMany(Function(x) x.Transations)
                texts("TT_" & keyOf(tran.EnglishText)) = tran.EnglishText
            Next
            ' Only the first reference for the language is used.
            Dim reference = all.FirstOrDefault(Function(x) x.LanguageID = userLanguageId)
            If reference IsNot Nothing AndAlso reference.Transations IsNot Nothing Then
                ' Blank foreign texts are skipped so that the English fallback stays in place.
                For Each tran In reference.Transations.Where(Function(x) Not String.IsNullOrWhiteSpace(x.ForeignText))
                    texts("TT_" & keyOf(tran.EnglishText)) = tran.ForeignText
                Next
            End If
            ' Properties are read from the IRepository interface but are set on this instance;
            ' only writable string properties whose names start with TT_ are touched.
            For Each prop In GetType(IRepository).GetProperties.Where(Function(x) x.Name.StartsWith("TT_") AndAlso x.PropertyType Is GetType(String) AndAlso x.CanWrite)
                Dim text As String = Nothing
                ' With no row for a property, the name without its "TT_" prefix is used, so
                ' TT_SAVE shows "SAVE".
                prop.SetValue(Me, If(texts.TryGetValue(prop.Name, text), text, prop.Name.Substring(3)))
            Next
            ' The language is recorded only after every property is set, so a failure partway
            ' leaves the old id and allows a retry without forcing.
            CurrentLanguageId = userLanguageId
            CommunityToolkit.Mvvm.Messaging.IMessengerExtensions.Send(CommunityToolkit.Mvvm.Messaging.WeakReferenceMessenger.Default, New TranslationsRaisePropertyChangedMessage)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region
#Region "Public Partial - Lists"

    Public Async Function GetPermissionsList() As Task Implements IRepository.GetPermissionsList
        Try
            PermissionsListAll = New List(Of Permission)(Await HttpClient.GetPermissionsList())
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function GetPermissionsMap() As Task Implements IRepository.GetPermissionsMap
        Try
            Dim data = Await HttpClient.GetPermissionsMap()
            PermissionMapListAll = New List(Of PermissionMapping)(data.ToList)
            data = Nothing
            For Each pmap In PermissionMapListAll
                ' Takes the name of the matching permission, or "job type" when none matches;
                ' PermissionsListAll must already be loaded.
                pmap.PermissionName = PermissionsListAll.Where(Function(x) x.PermissionId = pmap.PermissionId).Select(Function(x) x.Permission1).DefaultIfEmpty("job type").FirstOrDefault
                ' Missing flags and amounts default to False and 0, so later code can read these
                ' values without checking for null.
                If Not pmap.DefaultPermission.HasValue Then pmap.DefaultPermission = False
                If Not pmap.BasePay.HasValue Then pmap.BasePay = 0
                If Not pmap.PayType.HasValue Then pmap.PayType = 0
                If Not pmap.Salary.HasValue Then pmap.Salary = 0
            Next
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

#Region "Public Partial - Lookup Lists"

    ''' <summary>
    ''' Returns three pairs with values 0, 1 and 2 and descriptions from the translation service, or
    ''' Nothing if a step fails.
    ''' </summary>
    Private Async Function GetAvailabilityValueList() As Task(Of List(Of DescriptionIntegerValuePair))
        Try
            Dim data As New List(Of DescriptionIntegerValuePair)
            Dim testVal As DescriptionIntegerValuePair
            testVal = New DescriptionIntegerValuePair()

            testVal.Description = Await TranslationService.Translate("In-Store and Web", 0)
            testVal.Value = 0
            data.Add(testVal)
            Dim testVal1 As New DescriptionIntegerValuePair()
            testVal1.Description = Await TranslationService.Translate("In-Store Only", 0)
            testVal1.Value = 1
            data.Add(testVal1)
            Dim testVal2 As New DescriptionIntegerValuePair()
            testVal2.Description = Await TranslationService.Translate("Web Only", 0)
            testVal2.Value = 2
            data.Add(testVal2)
            Return data
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

#End Region
#Region "New style User Permissions Map"

    Private Async Function GetOrderTypes() As Task
        Try
            Dim td = Await HttpClient.OrderTypes()
            Dim tdata = New List(Of OrderType)(td)
            For Each opt In tdata.ToList()


                opt.OrderTypeIconData = PosExtensions.Utilities.XamlPathConstants.XamlPathOrderTypeIcon(opt.OrderTypeId)

                If (opt.MandatoryGratuity.GetValueOrDefault()) Then
                    ' GratuityAmount is held as a fraction, so 0.18 is shown as "18%".
                    opt.GratuityAmountPercentText = $"{(opt.GratuityAmount * 100).ToString()}%"
                    opt.GratuityMinimumGuestText = $"{opt.MinimumGuestsForGratuity.ToString()} GUESTS"
                    opt.IncludeTaxInGratuityCalculationText = If(opt.IncludeTaxInGratuityCalculation.GetValueOrDefault(), "YES", "NO")
                    opt.ExcludeDiscountFromMandatoryGratuityText = If(opt.ExcludeDiscountFromMandatoryGratuity.GetValueOrDefault(), "YES", "NO")
                Else
                    ' When mandatory gratuity is off or not set, the fields show placeholders
                    ' instead of values.
                    opt.GratuityAmountPercentText = "NONE (DISABLED)"
                    opt.GratuityMinimumGuestText = "*"
                    opt.IncludeTaxInGratuityCalculationText = "*"
                    opt.ExcludeDiscountFromMandatoryGratuityText = "*"
                End If

            Next

            ' OrderTypes is assigned only after every item has been processed, so a failure keeps
            ' the previous list.
            OrderTypes = New List(Of OrderType)(tdata)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

End Class
