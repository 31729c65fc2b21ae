' Looks customers up either by phone number or by free-text filter and publishes the matches as
' CustomerSearchResults. FillCustomerSearchResults, which GetCustomerInfoCommand also runs for
' phone lookups, does nothing while InputFieldsVisible is True. Otherwise it passes
' PhoneNumberText or CustomerSearchFilter to GetCustomerSearchResults. That method normalises the
' query, fetches matches from HttpClient and fills each result's display phone texts. It then
' replaces the list and raises the change notification. Exceptions in either method are logged and
' swallowed, which leaves the earlier results in place.
Imports LormeTia
Imports PosExtensions
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace ViewModels.CustomerInfo
Partial Public Class CustomerInfoViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

#Region "Search Results"

    ''' <summary>
    ''' The phone screen's entries run this on Done: it looks the customer up by the phone number typed.
    ''' </summary>
    Public ReadOnly Property GetCustomerInfoCommand As ICommand = New CommunityToolkit.Mvvm.Input.AsyncRelayCommand(Function() FillCustomerSearchResults(True))

    Private Async Function GetCustomerSearchResults(searchQuery As String, isPhoneNumber As Boolean) As Task
        Try
            Dim Results As New List(Of CustomerSearchResult)
            ' A null query is treated as empty, so it skips the search and ends by publishing an
            ' empty result list.
            If searchQuery Is Nothing Then searchQuery = ""
            If Len(searchQuery) > 0 AndAlso isPhoneNumber Then
                Dim cleanPhone = _customerInfo.CleanPhoneNumber(searchQuery)
                searchQuery = cleanPhone.ToString.Trim
            Else
                ' Before free-text queries go to the search service, their apostrophes are turned
                ' into backticks.
                searchQuery = Replace(searchQuery, "'", "`")
            End If
            If Len(searchQuery) > 0 Then
                If isPhoneNumber = True Then
                    searchQuery = Replace(searchQuery, "(", "")
                    searchQuery = Replace(searchQuery, ")", "")
                    searchQuery = Replace(searchQuery, "-", "")
                    ' Phone lookups need strictly more digits than
                    ' autoCustomerLookupMinimumDigits: with a minimum of 6, seven digits search
                    ' and six do not, which leaves Results empty.
                    If Not disableAutoCustomerPhoneLookup AndAlso Len(searchQuery) > autoCustomerLookupMinimumDigits Then
                        Results = New List(Of CustomerSearchResult)((Await HttpClient.GetCustomersListSearchResults(searchQuery, isPhoneNumber)).ToList)
                    End If
                Else
                    Results = New List(Of CustomerSearchResult)((Await HttpClient.GetCustomersListSearchResults(searchQuery, isPhoneNumber)).ToList)
                End If

                'Format Phone Numbers
                For Each customer In Results
                    customer.PhoneNumberText = If(
                        Len(customer.PhoneNumberClean) > 0,
                        _customerInfo.FormatPhoneCallerId(customer.PhoneNumberClean, Dataservice.PhoneFormatSettings),
                        String.Empty)
                    customer.AlternatePhoneNumberText = If(
                        Len(customer.AlternatePhoneNumberClean) > 0,
                        _customerInfo.FormatPhoneCallerId(customer.AlternatePhoneNumberClean, Dataservice.PhoneFormatSettings),
                        String.Empty)
                Next
            End If
            ' A new list is assigned each time, so a short or empty query clears matches shown
            ' before.
            CustomerSearchResults = New List(Of CustomerSearchResult)(Results)
            OnPropertyChanged("CustomerSearchResults")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function FillCustomerSearchResults(isPhoneNumber As Boolean) As Task
        Try
            If InputFieldsVisible = False Then
                If isPhoneNumber = True Then
                    Await GetCustomerSearchResults(PhoneNumberText, True)
                Else
                    Await GetCustomerSearchResults(CustomerSearchFilter, False)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region

End Class
End Namespace
