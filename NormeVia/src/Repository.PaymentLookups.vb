' Fills the repository's lookup lists (void reasons, foreign currencies, transaction types,
' customer accounts) from HttpClient calls, logging any failure through ErrorLog, and resolves
' English text to a stored translation. The void-reason, currency and transaction-type loaders
' replace their list with an empty one on failure, while the customer-account loader leaves the
' existing list untouched. GetCustomerAccounts depends on GetLocalTranslation for the
' document-type and status names it sends to the server.
Imports LormeTia
Imports CloudClient
Imports System.Xml.Serialization
Imports SettingsHelpers
Imports PosExtensions
Imports HttpClientAPI
Imports System.ComponentModel
Imports MobileEntities
Imports PosExtensionsStandard

#If Not XAMARIN Then
Imports Microsoft.Win32
Imports System.Drawing.Printing
#End If

Partial Public Class Repository
    Implements INotifyPropertyChanged, IRepository

    Private Async Function GetVoidReasons() As Task
        Try
            ' The awaited result is copied into a new List; on any exception the property becomes
            ' an empty list rather than Nothing.
            VoidReasons = New List(Of VoidReason)(Await HttpClient.GetVoidReasons())
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            VoidReasons = New List(Of VoidReason)
        End Try
    End Function
    Private Async Function GetForeignCurrencies() As Task
        Try
            ForeignCurrencies = New List(Of ForeignCurrency)(Await HttpClient.ForeignCurrencyList(False))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ForeignCurrencies = New List(Of ForeignCurrency)
        End Try
    End Function
    Private Async Function GetTransactionTypes() As Task
        Try
            TransactionTypes = New List(Of TransactionType)(Await HttpClient.TransactionTypes(False, False, False))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            TransactionTypes = New List(Of TransactionType)
        End Try
    End Function

    ''' <summary>
    ''' A language id of 0 means no translation, and the default of 99 is replaced with the default
    ''' language id before the lookup.
    ''' </summary>
    Async Function GetLocalTranslation(englishText As String, Optional userLanguageId As Integer = 99) As Task(Of String) Implements IRepository.GetLocalTranslation
        Try
            If userLanguageId = 0 Then
                Return englishText
            End If
            If userLanguageId = 99 Then
                userLanguageId = PosExtensions._translations.GetDefaultLanguageID()
            End If
            If Translations Is Nothing Then
                Return englishText
            End If
            ' The first translation set whose LanguageID matches is searched for an exact
            ' EnglishText match; if no set matches, the chained call throws and the Catch returns
            ' the English text.
            Dim translated = Translations.Where(Function(tr) tr.LanguageID = userLanguageId).Select(Function(tr) tr.Transations).FirstOrDefault.Where(Function(tran) tran.EnglishText = englishText).Select(Function(ai) ai.ForeignText).FirstOrDefault
            ' A blank or whitespace-only translation falls back to the English text, so "SALE"
            ' with a translation of " " still returns "SALE".
            If translated IsNot Nothing AndAlso Len(Trim(translated)) > 0 Then
                Return translated
            End If
            Return englishText
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return englishText
        End Try
    End Function
    Private Async Function GetMenuTypeValueList() As Task(Of List(Of DescriptionIntegerValuePair))
        Try
            Dim l As New List(Of DescriptionIntegerValuePair)
            ' Regular Menu maps to value 1 and Bar Menu to value 2, each description passed
            ' through TranslationService.Translate with language 0.
            Dim set1 As New DescriptionIntegerValuePair With {.Description = Await TranslationService.Translate("Regular Menu", 0)}
            set1.Value = 1
            l.Add(set1)
            Dim set2 As New DescriptionIntegerValuePair With {.Description = Await TranslationService.Translate("Bar Menu", 0)}
            set2.Value = 2
            l.Add(set2)
            Return l
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Unlike the list loaders, this returns Nothing on failure, so callers must check for
            ' it.
            Return Nothing
        End Try
    End Function
    Public Async Function GetCustomerAccounts() As Task Implements IRepository.GetCustomerAccounts
        Try
            ' Each status and document-type word is translated into the default language before
            ' being sent.
            Dim CurrentDocumentType = Await GetLocalTranslation("SALE", PosExtensions._translations.GetDefaultLanguageID)
            Dim PaymentDocumentType = Await GetLocalTranslation("PAYMENT", PosExtensions._translations.GetDefaultLanguageID)
            Dim OrderDocumentType = Await GetLocalTranslation("ORDER", PosExtensions._translations.GetDefaultLanguageID)
            Dim StatusAvailable = Await GetLocalTranslation("AVAILABLE", PosExtensions._translations.GetDefaultLanguageID)
            Dim l = Await HttpClient.GetCustomerAccountsList(CurrentDocumentType, PaymentDocumentType, OrderDocumentType, StatusAvailable, False)
            CustomerAccounts = New List(Of CustomerAccount)(l)
        Catch ex As Exception
            ' On failure CustomerAccounts keeps whatever value it held before this call.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
