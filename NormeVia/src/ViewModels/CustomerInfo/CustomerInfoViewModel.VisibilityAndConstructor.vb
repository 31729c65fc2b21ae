' Holds the account-limit, order-type and visibility properties of the customer screen, its
' constructor, and helpers for resetting and editing the selected customer. Every setter here
' returns early when the value is unchanged, so OnPropertyChanged fires only on a real change. The
' constructor subscribes to setup, order-type and caller-ID messages on the weak-reference
' messenger, builds the commands the view binds to, and then puts the screen into its phone-lookup
' starting state through SetTaxExemptList and ResetFields. GetDistanceDuration builds one address
' string from the selected detail, asks the distance and geocode services about it, stores the
' answers on SelectedCustomerDetail and saves them through the HTTP client. RunWordFilter passes
' the customer's name, notes and address fields through the configured word filters.
Imports LormeTia
Imports WelsanexPosModelsStandard
Imports NormeVia.ViewModels.Base
Imports WelsanexPosModelsStandard.Enums
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.Input
Imports PosExtensions
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Namespace ViewModels.CustomerInfo

    Partial Public Class CustomerInfoViewModel
        Inherits BaseViewModel

        ''' <summary>
        ''' The fourth of the four limit presets. Like every setter in this file, it skips an equal
        ''' value, so bindings are not told of a change that did not happen.
        ''' </summary>
        Public Property CustomerAccountLimit4 As Integer
            Get
                Return _CustomerAccountLimit4
            End Get
            Set(value As Integer)
                If _CustomerAccountLimit4 = value Then
                    Return
                End If
                _CustomerAccountLimit4 = value
                OnPropertyChanged(NameOf(CustomerAccountLimit4))
            End Set
        End Property

        ''' <summary>
        ''' Zero means no preset is chosen. ResetFields puts it back to 0, and
        ''' CustomerAccountLimitPresetsCount sets it to 1 through 4 only when exactly one preset is
        ''' visible.
        ''' </summary>
        Public Property SelectedCustomerAccountLimitId As Integer
            Get
                Return _SelectedCustomerAccountLimitId
            End Get
            Set(value As Integer)
                If _SelectedCustomerAccountLimitId = value Then
                    Return
                End If
                _SelectedCustomerAccountLimitId = value
                OnPropertyChanged(NameOf(SelectedCustomerAccountLimitId))
            End Set
        End Property

        ''' <summary>
        ''' Read when CustomerResultsButtonClicked builds the continue message, so the order type
        ''' most recently set is the one sent. SetOrderTypeId writes the backing field directly, so
        ''' that path raises no change notification for this property.
        ''' </summary>
        Public Property OrderTypeId As Integer
            Get
                Return _OrderTypeId
            End Get
            Set(value As Integer)
                If _OrderTypeId = value Then
                    Return
                End If
                _OrderTypeId = value
                OnPropertyChanged(NameOf(OrderTypeId))
            End Set
        End Property

        Public Property CustomerAccountBarcodeVisible As Boolean
            Get
                Return _CustomerAccountBarcodeVisible
            End Get
            Set(value As Boolean)
                If _CustomerAccountBarcodeVisible = value Then
                    Return
                End If
                _CustomerAccountBarcodeVisible = value
                OnPropertyChanged(NameOf(CustomerAccountBarcodeVisible))
            End Set
        End Property

        Public Property CustomerImageVisible As Boolean
            Get
                Return _CustomerImageVisible
            End Get
            Set(value As Boolean)
                If _CustomerImageVisible = value Then
                    Return
                End If
                _CustomerImageVisible = value
                OnPropertyChanged(NameOf(CustomerImageVisible))
            End Set
        End Property

        Public Property SignatureImageVisible As Boolean
            Get
                Return _SignatureImageVisible
            End Get
            Set(value As Boolean)
                If _SignatureImageVisible = value Then
                    Return
                End If
                _SignatureImageVisible = value
                OnPropertyChanged(NameOf(SignatureImageVisible))
            End Set
        End Property

        Public Property CallerIdPhoneIconVisible As Boolean
            Get
                Return _CallerIdPhoneIconVisible
            End Get
            Set(value As Boolean)
                If _CallerIdPhoneIconVisible = value Then
                    Return
                End If
                _CallerIdPhoneIconVisible = value
                OnPropertyChanged(NameOf(CallerIdPhoneIconVisible))
            End Set
        End Property

        Public Property MessageComposeVisible As Boolean
            Get
                Return _MessageComposeVisible
            End Get
            Set(value As Boolean)
                If _MessageComposeVisible = value Then
                    Return
                End If
                _MessageComposeVisible = value
                OnPropertyChanged(NameOf(MessageComposeVisible))
            End Set
        End Property

        Public Property EmailButtonVisible As Boolean
            Get
                Return _EmailButtonVisible
            End Get
            Set(value As Boolean)
                If _EmailButtonVisible = value Then
                    Return
                End If
                _EmailButtonVisible = value
                OnPropertyChanged(NameOf(EmailButtonVisible))
            End Set
        End Property

        Public Property CustomerAccountPaymentErrorVisible As Boolean
            Get
                Return _CustomerAccountPaymentErrorVisible
            End Get
            Set(value As Boolean)
                If _CustomerAccountPaymentErrorVisible = value Then
                    Return
                End If
                _CustomerAccountPaymentErrorVisible = value
                OnPropertyChanged(NameOf(CustomerAccountPaymentErrorVisible))
            End Set
        End Property

        Public Property CustomerAccountPaymentVisible As Boolean
            Get
                Return _CustomerAccountPaymentVisible
            End Get
            Set(value As Boolean)
                If _CustomerAccountPaymentVisible = value Then
                    Return
                End If
                _CustomerAccountPaymentVisible = value
                OnPropertyChanged(NameOf(CustomerAccountPaymentVisible))
            End Set
        End Property

        Public Property CustomerAccountsButtonVisible As Boolean
            Get
                Return _CustomerAccountsButtonVisible
            End Get
            Set(value As Boolean)
                If _CustomerAccountsButtonVisible = value Then
                    Return
                End If
                _CustomerAccountsButtonVisible = value
                OnPropertyChanged(NameOf(CustomerAccountsButtonVisible))
            End Set
        End Property

        ''' <summary>
        ''' The four limit visibility flags are what CustomerAccountLimitPresetsCount counts when it
        ''' decides whether a single preset can be chosen automatically.
        ''' </summary>
        Public Property CustomerAccountLimit1Visible As Boolean
            Get
                Return _CustomerAccountLimit1Visible
            End Get
            Set(value As Boolean)
                If _CustomerAccountLimit1Visible = value Then
                    Return
                End If
                _CustomerAccountLimit1Visible = value
                OnPropertyChanged(NameOf(CustomerAccountLimit1Visible))
            End Set
        End Property

        Public Property CustomerAccountLimit2Visible As Boolean
            Get
                Return _CustomerAccountLimit2Visible
            End Get
            Set(value As Boolean)
                If _CustomerAccountLimit2Visible = value Then
                    Return
                End If
                _CustomerAccountLimit2Visible = value
                OnPropertyChanged(NameOf(CustomerAccountLimit2Visible))
            End Set
        End Property

        Public Property CustomerAccountLimit3Visible As Boolean
            Get
                Return _CustomerAccountLimit3Visible
            End Get
            Set(value As Boolean)
                If _CustomerAccountLimit3Visible = value Then
                    Return
                End If
                _CustomerAccountLimit3Visible = value
                OnPropertyChanged(NameOf(CustomerAccountLimit3Visible))
            End Set
        End Property

        Public Property CustomerAccountLimit4Visible As Boolean
            Get
                Return _CustomerAccountLimit4Visible
            End Get
            Set(value As Boolean)
                If _CustomerAccountLimit4Visible = value Then
                    Return
                End If
                _CustomerAccountLimit4Visible = value
                OnPropertyChanged(NameOf(CustomerAccountLimit4Visible))
            End Set
        End Property

        ''' <summary>
        ''' Shown in place of account details when the customer has no account. The constructor
        ''' starts it hidden.
        ''' </summary>
        Public Property NoCustomerAccountVisible As Boolean
            Get
                Return _NoCustomerAccountVisible
            End Get
            Set(value As Boolean)
                If _NoCustomerAccountVisible = value Then
                    Return
                End If
                _NoCustomerAccountVisible = value
                OnPropertyChanged(NameOf(NoCustomerAccountVisible))
            End Set
        End Property

        ''' <summary>
        ''' HideBottomViews clears this flag unless it is passed "noloyaltycard". The constructor
        ''' and ResetFields also clear it.
        ''' </summary>
        Public Property NoLoyaltyCardVisible As Boolean
            Get
                Return _NoLoyaltyCardVisible
            End Get
            Set(value As Boolean)
                If _NoLoyaltyCardVisible = value Then
                    Return
                End If
                _NoLoyaltyCardVisible = value
                OnPropertyChanged(NameOf(NoLoyaltyCardVisible))
            End Set
        End Property

        Public Property PhoneErrorVisible As Boolean
            Get
                Return _PhoneErrorVisible
            End Get
            Set(value As Boolean)
                If _PhoneErrorVisible = value Then
                    Return
                End If
                _PhoneErrorVisible = value
                OnPropertyChanged(NameOf(PhoneErrorVisible))
            End Set
        End Property

        ''' <summary>
        ''' ResetFields turns this on as part of returning the screen to the lookup step.
        ''' </summary>
        Public Property CustomerLookupVisible As Boolean
            Get
                Return _CustomerLookupVisible
            End Get
            Set(value As Boolean)
                If _CustomerLookupVisible = value Then
                    Return
                End If
                _CustomerLookupVisible = value
                OnPropertyChanged(NameOf(CustomerLookupVisible))
            End Set
        End Property

        Public Property PhoneNumberVisible As Boolean
            Get
                Return _PhoneNumberVisible
            End Get
            Set(value As Boolean)
                If _PhoneNumberVisible = value Then
                    Return
                End If
                _PhoneNumberVisible = value
                OnPropertyChanged(NameOf(PhoneNumberVisible))
            End Set
        End Property

        ''' <summary>
        ''' The message handlers are registered first, with Me as the recipient. The starting state
        ''' is set afterwards, and any exception along the way is logged, which leaves the rest of
        ''' the setup undone.
        ''' </summary>
        Public Sub New()

            Try
                ' The handler is an Async Sub lambda, so an exception thrown by InitialSetup after
                ' its first await is not caught by this constructor's Try.
                WeakReferenceMessenger.Default.Register(Of ViewModelInitialSetupMessage)(
                    Me,
                    Async Sub(r, x)
                        Await InitialSetup()

                    End Sub)

                ' Does the same as SetOrderTypeId(id, False) for the order type, the
                ' account-button flag and the button text. It goes through the OrderTypeId setter,
                ' so it does raise a change notification, but it leaves the account button's
                ' permission and visibility as they were.
                WeakReferenceMessenger.Default.Register(Of StandardMessages.CustomerInfoSetOrderTypeId)(
                Me,
                Sub(r, x)
                    OrderTypeId = x.orderTypeId
                    IsFromCustomerAccountButton = False
                    ContinueButtonText = TT_CONTINUE
                End Sub)

                ' Calls from the caller-ID box and from the modem arrive as separate message types
                ' and are handled by separate methods.
                WeakReferenceMessenger.Default.Register(Of StandardMessages.CallerIdBoxCallReceivedMessage)(
                Me,
                Async Sub(r, x)
                    Await CallReceived(x)
                End Sub)

                WeakReferenceMessenger.Default.Register(Of StandardMessages.CallerIdModemCallReceivedMessage)(
                Me,
                Async Sub(r, x)
                    Await CallerIdModemCallReceived(x)
                End Sub)

                ' Starting flags. ResetFields, called at the end of the constructor, sets several
                ' of these again.
                PhoneErrorVisible = False
                OrderHistoryVisible = False
                SummaryVisible = False
                MessageComposeVisible = False
                ComposeMessageSubjectEnabled = False

                ' Pairs with IsCapsLock being set to True further down, so the screen opens with
                ' caps lock on.
                CapsLockForeground = "Yellow"

                CallerIdList = New List(Of CallerIDLogInfo)

                ' Gives bindings an empty list before any search runs. GetCustomerSearchResults
                ' replaces it with a new list on each search.
                CustomerSearchResults = New List(Of CustomerSearchResult)

                SelectedCustomer = New Customer

                ReorderButtonCommand = New RelayCommand(Of Object)(AddressOf ReorderButtonClicked)
                SelectNextFieldCommand = New RelayCommand(Of Object)(AddressOf SelectNextField)
                CustomerInfoButtonClickCommand = New RelayCommand(Of String)(AddressOf CustomerInfoKeyboardButtonClicked)
                PhoneNumberButtonCommand = New RelayCommand(Of Object)(AddressOf PhoneNumberButtonClicked)
                ' RelayCommand takes a synchronous action, so the async handlers are wrapped in
                ' Async Sub lambdas. Their exceptions do not reach the command.
                MainButtonCommand = New RelayCommand(Of String)(Async Sub(x)
                                                                    Await MainButtonClicked(x)

                                                                End Sub)
                CallerIdSelectedCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                          Await CallerIdButtonClicked(CStr(x))

                                                                      End Sub)
                ' CInt throws when the command parameter is not numeric. Inside this lambda that
                ' exception is not caught by the constructor's Try.
                CustomerAccountPaymentNumberPadButtonCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                                               CustomerAccountPaymentNumberPadButtonClicked(CInt(x))

                                                                                           End Sub)
                ' The results button loads the customer with False and may then send the continue
                ' message. The edit button below loads the same id with True and sends nothing.
                CustomerResultsButtonCommand = New RelayCommand(Of Object)(AddressOf CustomerResultsButtonClicked)
                CustomerResultsEditButtonCommand = New RelayCommand(Of Object)(Async Sub(x)
                                                                                   Await LoadCustomer(CInt(x), True)

                                                                               End Sub)
                PhoneNumberTypeButtonCommand = New RelayCommand(Of Object)(AddressOf PhoneNumberTypeButtonClicked)
                DeliveryZoneSelectedCommand = New RelayCommand(Of Object)(AddressOf DeliveryZoneSelected)
                CustomerDetailSelectedCommand = New RelayCommand(Of Object)(AddressOf CustomerDetailSelected)
                CustomerTypeSelectedCommand = New RelayCommand(Of Object)(AddressOf CustomerTypeSelected)
                CustomerAccountPaymentErrorVisible = False
                CustomerAccountPaymentText = ""
                CustomerAccountPaymentVisible = False
                DeliveryZonesList = New List(Of DeliveryZone)
                LoyaltyCardVisible = False
                NoLoyaltyCardVisible = False
                CustomerAccountVisible = False
                NoCustomerAccountVisible = False
                CustomerImageVisible = False
                SignatureImageVisible = False
                IsFromCustomerAccountButton = False
                IsCapsLock = True
                ' Defaults to Finished. SetOrderTypeId and the order-type message switch the text
                ' between Continue and Finished.
                ContinueButtonText = TT_FINISHED
                SetTaxExemptList()
                ' Runs last, so the screen starts with the phone field active, the number pad on
                ' and the keyboard off.
                ResetFields()

                Dim finished As Boolean = System.Threading.Tasks.Task.Run(Of Boolean)(Async Function() As Task(Of Boolean)

                                                                          End Function).Result()

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Offers two choices whose Value matches the customer's TaxExempt flag: Taxable maps to
        ''' False and Exempt maps to True. Each description has a leading space.
        ''' </summary>
        Private Sub SetTaxExemptList()
            Try
                TaxExemptList = New List(Of DescriptionBooleanValuePair)
                TaxExemptList.Add(New DescriptionBooleanValuePair With {.Description = " " & TT_TAXABLE, .Value = False})
                TaxExemptList.Add(New DescriptionBooleanValuePair With {.Description = " " & TT_TAXEXEMPT, .Value = True})

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Returns the screen to the phone-lookup step. It clears the customer, the search text,
        ''' the phone texts, the results and the bottom panels, and makes the phone field the active
        ''' one.
        ''' </summary>
        Public Sub ResetFields()
            Try
                SelectedCustomerAccountLimitId = 0
                CalledFromOrderEntryScreen = False
                SummaryVisible = False
                OrderHistoryVisible = False
                MessageComposeVisible = False
                RewardsVisible = False
                CustomerSearchResults = New List(Of CustomerSearchResult)
                CustomerLookupVisible = True
                PhoneNumberVisible = True
                SummaryVisible = False
                ' FillCustomerSearchResults searches only while this is False, so a reset turns
                ' phone and name searching back on.
                InputFieldsVisible = False
                LoyaltyCardVisible = False
                NoLoyaltyCardVisible = False
                CustomerAccountVisible = False
                SelectedCustomer = New Customer
                ' An empty filter and an empty phone text produce an empty result list on the next
                ' search rather than a search across every customer.
                CustomerSearchFilter = ""
                KeyboardEnabled = False
                PhoneNumberPadEnabled = True
                PhoneNumberText = ""
                AlternatePhoneText = ""
                PhoneNumberBackground = "White"
                PhoneNumberForeground = "Black"
                SelectedCustomer = New Customer
                ' Set directly rather than through SetActiveElementName, so no scroll message is
                ' sent. The keyboard and number-pad flags are set just above to the same pairing
                ' that method would give.
                ActiveElementName = "txtPhoneNumber"
                KeyboardVisible = False
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Hides each of the six bottom panels except the one named. It never shows a panel:
        ''' passing "history" only leaves OrderHistoryVisible as it was. A name that matches none of
        ''' the six, including an empty string, hides all six.
        ''' </summary>
        Public Sub HideBottomViews(excludeView As String)
            Try
                If excludeView <> "summary" Then
                    SummaryVisible = False
                End If

                If excludeView <> "history" Then
                    OrderHistoryVisible = False
                End If

                If excludeView <> "loyaltycard" Then
                    LoyaltyCardVisible = False
                End If

                If excludeView <> "noloyaltycard" Then
                    NoLoyaltyCardVisible = False
                End If

                If excludeView <> "customeraccount" Then
                    CustomerAccountVisible = False
                End If

                If excludeView <> "rewards" Then
                    RewardsVisible = False
                End If

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Button 0 selects a landline. Any other id, not just 1, selects a mobile phone.
        ''' </summary>
        Private Sub PhoneNumberTypeButtonClicked(buttonId As Integer)
            Try
                SelectedCustomer.PhoneNumberType = If(buttonId = 0, LormeTia.Enums.ePhoneNumberType.eLandLine, LormeTia.Enums.ePhoneNumberType.eMobilePhone)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Does nothing when the distance display setting is off. Any exception stops the method at
        ''' that point and is only logged, so a failure before the save call leaves the database as
        ''' it was.
        ''' </summary>
        Private Sub GetDistanceDuration()
            Try
                Dim address As String = ""

                If Dataservice.DeliveryMapSettings.DeliveryMapDisplayDistance = False Then
                    Return
                End If

                ' Each part is trimmed and followed by one space. For example, street number "12",
                ' street "Main St", city "Springfield" and postal code "12345" give "12 Main St
                ' Springfield 12345". A Nothing part throws here.
                address = address & SelectedCustomerDetail.StreetNumber.Trim & " "
                address = address & SelectedCustomerDetail.Street.Trim & " "
                address = address & SelectedCustomerDetail.City.Trim & " "
                address &= SelectedCustomerDetail.PostalCode.Trim

                ' A non-blank suffix is trimmed and appended after one space. A blank suffix adds
                ' nothing.
                If Microsoft.VisualBasic.Strings.Len(Microsoft.VisualBasic.Strings.Trim(Dataservice.DeliveryMapSettings.DeliveryMapLocationSuffix)) > 0 Then
                    address &= " " & Microsoft.VisualBasic.Strings.Trim(Dataservice.DeliveryMapSettings.DeliveryMapLocationSuffix)
                End If

                Dim distanceResults As GoogleDistanceResult = GoogleDistance.GetDistance(address, Dataservice.DeliveryMapSettings, TT_INVALIDADDRESS)
                SelectedCustomerDetail.Distance = distanceResults.Distance
                SelectedCustomerDetail.Duration = distanceResults.Duration
                SelectedCustomerDetail.Geocode = distanceResults.Geocode
                ' The text starts as the distance alone. When a duration is present it is appended
                ' after a slash, so a distance of 5 and a duration of "12 mins" read "5 / 12
                ' mins".
                SelectedCustomerDetail.DistanceDurationText = distanceResults.Distance.ToString

                If Microsoft.VisualBasic.Strings.Len(SelectedCustomerDetail.Duration) > 0 Then
                    SelectedCustomerDetail.DistanceDurationText &= " / " & SelectedCustomerDetail.Duration
                End If
                distanceResults = Nothing

                'Get actual geocode values
                Dim geo As String = _googleGeocode.GetCoordinates(address, Dataservice.DeliveryMapSettings)

                ' Replaces the geocode taken from the distance result, so the value saved below is
                ' the one returned by the coordinates lookup.
                SelectedCustomerDetail.Geocode = geo.ToString()
                geo = Nothing

                'Save in DB
                Dataservice.HttpClient.SaveGeocodeDistanceDuration(SelectedCustomerDetail)

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        Public Sub SaveNewBitmapImage(imageBitmapFile As String, isSignatureImage As Boolean)
        End Sub

        ''' <summary>
        ''' Writes the chosen zone straight onto the selected address. The value is not checked
        ''' against DeliveryZonesList.
        ''' </summary>
        Private Sub DeliveryZoneSelected(deliveryZoneId As Integer)
            Try
                SelectedCustomerDetail.DeliveryZoneId = deliveryZoneId
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Each field is replaced in place by its filtered value, using the customer's name and
        ''' notes and seven address fields of the selected detail. An exception stops the filtering
        ''' at that field, so the fields before it keep their filtered values.
        ''' </summary>
        Private Sub RunWordFilter()

            Try
                With SelectedCustomer
                    .FirstName = WordFilters.ApplyWordFilter(.FirstName, Dataservice.WordFilters)
                    .LastName = WordFilters.ApplyWordFilter(.LastName, Dataservice.WordFilters)
                    .AdditionalNotes = WordFilters.ApplyWordFilter(.AdditionalNotes, Dataservice.WordFilters)
                End With

                With SelectedCustomerDetail
                    .Street = WordFilters.ApplyWordFilter(.Street, Dataservice.WordFilters)
                    .Street2 = WordFilters.ApplyWordFilter(.Street2, Dataservice.WordFilters)
                    .Street3 = WordFilters.ApplyWordFilter(.Street3, Dataservice.WordFilters)
                    .City = WordFilters.ApplyWordFilter(.City, Dataservice.WordFilters)
                    .Region = WordFilters.ApplyWordFilter(.Region, Dataservice.WordFilters)
                    .PostalCode = WordFilters.ApplyWordFilter(.PostalCode, Dataservice.WordFilters)
                    .StreetNumber = WordFilters.ApplyWordFilter(.StreetNumber, Dataservice.WordFilters)
                End With
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

    End Class

End Namespace
