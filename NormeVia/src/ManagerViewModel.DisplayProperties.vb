' Holds the display state of the manager view model: Boolean flags that show or hide panels,
' buttons and error markers, and strings for labels, image paths, path data, background values and
' command text. Each property wraps a backing field of the partial class and follows one pattern:
' compare the incoming value with the field, leave at once if they match, otherwise store it and
' call OnPropertyChanged with the property's name. No property reads or writes another, so callers
' can set them in any order and one flag never changes another. BaseViewModel, reached through the
' imported namespace, supplies OnPropertyChanged.
Imports NormeVia.ViewModels.Base

Partial Public Class ManagerViewModel
    Inherits BaseViewModel

#Region "Variables"

    ''' <summary>
    ''' ExternalApp1Visible
    ''' </summary>
    Public Property ExternalApp1Visible As Boolean
        Get
            ' The getter returns the backing field as stored, with no computation. Until the first
            ' set, it holds whatever the field was given at declaration, or False if the field has
            ' no initializer.
            Return _ExternalApp1Visible
        End Get
        Set(ByVal value As Boolean)
            ' The equality check stops a repeated assignment from raising PropertyChanged. Without
            ' it, every set would refresh the bound views again, including a two-way binding
            ' writing back the value it just read.
            If _ExternalApp1Visible = value Then
                Exit Property
            End If
            ' The field is stored before the notification so that any handler reading the property
            ' through the getter sees the new value. If a handler then sets the same value again,
            ' the guard above exits at once instead of notifying a second time.
            _ExternalApp1Visible = value
            ' NameOf keeps the reported name in step with a rename. A hand-typed string that no
            ' longer matched the property name would leave bound views showing the old value.
            OnPropertyChanged(NameOf(ExternalApp1Visible))
        End Set
    End Property

    ''' <summary>
    ''' CashDrawersVisible
    ''' </summary>
    Public Property CashDrawersVisible As Boolean
        Get
            ' CashDrawersVisible uses the same compare, store and notify steps. It is read and
            ' written apart from CashDrawerCountVisible and the other drawer flags.
            Return _CashDrawersVisible
        End Get
        Set(ByVal value As Boolean)
            ' Trace: with the field False, setting True finds False = True is False, so the field
            ' becomes True and the name is reported. Setting True again finds True = True and
            ' exits before either step.
            If _CashDrawersVisible = value Then
                Exit Property
            End If
            _CashDrawersVisible = value
            ' Only the name string reaches OnPropertyChanged and the new value is not passed, so a
            ' listener gets the value by reading the property back.
            OnPropertyChanged(NameOf(CashDrawersVisible))
        End Set
    End Property

    ''' <summary>
    ''' EndOfDayVisible
    ''' </summary>
    Public Property EndOfDayVisible As Boolean
        Get
            ' EndOfDayVisible has no link to EndShiftVisible or EndShiftMessage in this code.
            ' Turning one on leaves the others as they were.
            Return _EndOfDayVisible
        End Get
        Set(ByVal value As Boolean)
            ' A Boolean has only two states, so a set either repeats the stored value and exits,
            ' or flips it and notifies. There is no third outcome for this flag.
            If _EndOfDayVisible = value Then
                Exit Property
            End If
            _EndOfDayVisible = value
            OnPropertyChanged(NameOf(EndOfDayVisible))
        End Set
    End Property

    ''' <summary>
    ''' ReportsVisible
    ''' </summary>
    Public Property ReportsVisible As Boolean
        Get
            ' ReportsVisible returns the field unchanged. Showing or hiding reports touches
            ' nothing but this field and its one notification.
            Return _ReportsVisible
        End Get
        Set(ByVal value As Boolean)
            If _ReportsVisible = value Then
                Exit Property
            End If
            _ReportsVisible = value
            OnPropertyChanged(NameOf(ReportsVisible))
        End Set
    End Property

    ''' <summary>
    ''' OrdersVisible
    ''' </summary>
    Public Property OrdersVisible As Boolean
        Get
            ' The getter has no side effects, so a binding may read OrdersVisible as often as it
            ' needs without changing state.
            Return _OrdersVisible
        End Get
        Set(ByVal value As Boolean)
            ' The comparison runs before the store, so the old value is still in the field at this
            ' point. Any code that needs the previous value must read it here, before it is
            ' overwritten.
            If _OrdersVisible = value Then
                Exit Property
            End If
            _OrdersVisible = value
            OnPropertyChanged(NameOf(OrdersVisible))
        End Set
    End Property

    ''' <summary>
    ''' CashDropsVisible
    ''' </summary>
    Public Property CashDropsVisible As Boolean
        Get
            ' CashDropsVisible is independent of CashDropDrawerSelectVisible, CashDropErrorVisible
            ' and CashDropsDeleteConfirmationVisible. Hiding this flag does not hide those.
            Return _CashDropsVisible
        End Get
        Set(ByVal value As Boolean)
            If _CashDropsVisible = value Then
                Exit Property
            End If
            ' The store comes after the guard, so the field is written only when the value
            ' actually changes.
            _CashDropsVisible = value
            OnPropertyChanged(NameOf(CashDropsVisible))
        End Set
    End Property


    ''' <summary>
    ''' LogoVisible
    ''' </summary>
    Public Property LogoVisible As Boolean
        Get
            ' LogoVisible and PrivateLogoImagePath are separate properties. Hiding the logo keeps
            ' the path, and changing the path does not show the logo.
            Return _LogoVisible
        End Get
        Set(ByVal value As Boolean)
            If _LogoVisible = value Then
                Exit Property
            End If
            _LogoVisible = value
            OnPropertyChanged(NameOf(LogoVisible))
        End Set
    End Property

    ''' <summary>
    ''' HeaderVisible
    ''' </summary>
    Public Property HeaderVisible As Boolean
        Get
            ' HeaderVisible is a plain guarded flag. Setting it to False when it already holds
            ' False raises nothing.
            Return _HeaderVisible
        End Get
        Set(ByVal value As Boolean)
            If _HeaderVisible = value Then
                Exit Property
            End If
            _HeaderVisible = value
            OnPropertyChanged(NameOf(HeaderVisible))
        End Set
    End Property

    ''' <summary>
    ''' EmployeeBankingVisible
    ''' </summary>
    Public Property EmployeeBankingVisible As Boolean
        Get
            ' EmployeeBankingVisible stands apart from the EmployeeBankDeposit flags further down.
            ' Each has its own field and its own notification.
            Return _EmployeeBankingVisible
        End Get
        Set(ByVal value As Boolean)
            If _EmployeeBankingVisible = value Then
                Exit Property
            End If
            _EmployeeBankingVisible = value
            OnPropertyChanged(NameOf(EmployeeBankingVisible))
        End Set
    End Property

    ''' <summary>
    ''' CashDrawerCountVisible
    ''' </summary>
    Public Property CashDrawerCountVisible As Boolean
        Get
            ' CashDrawerCountVisible is not tied to the currency, coin, checks and gift
            ' certificate flags below. Showing the count leaves each of those section flags as it
            ' was.
            Return _CashDrawerCountVisible
        End Get
        Set(ByVal value As Boolean)
            ' The single-line If form works the same as the block form used elsewhere. An
            ' unchanged value leaves before the field or the event is touched.
            If _CashDrawerCountVisible = value Then Exit Property
            _CashDrawerCountVisible = value
            OnPropertyChanged(NameOf(CashDrawerCountVisible))

        End Set
    End Property

    ''' <summary>
    ''' DrawerCountCurrencyVisible
    ''' </summary>
    Public Property DrawerCountCurrencyVisible As Boolean
        Get
            ' DrawerCountCurrencyVisible and DrawerCountCoinVisible can both be True at once.
            ' Nothing here makes them exclusive, so any one-at-a-time rule has to be kept by the
            ' code that sets them.
            Return _DrawerCountCurrencyVisible
        End Get
        Set(ByVal value As Boolean)
            If _DrawerCountCurrencyVisible = value Then Exit Property
            _DrawerCountCurrencyVisible = value
            OnPropertyChanged(NameOf(DrawerCountCurrencyVisible))

        End Set
    End Property

    ''' <summary>
    ''' DrawerCountCoinVisible
    ''' </summary>
    Public Property DrawerCountCoinVisible As Boolean
        Get
            Return _DrawerCountCoinVisible
        End Get
        Set(ByVal value As Boolean)
            ' Trace: with the field True, setting False stores False and reports
            ' "DrawerCountCoinVisible". NameOf produces that string, so it matches the property
            ' exactly.
            If _DrawerCountCoinVisible = value Then Exit Property
            _DrawerCountCoinVisible = value
            OnPropertyChanged(NameOf(DrawerCountCoinVisible))

        End Set
    End Property


    ''' <summary>
    ''' DrawerCountChecksVisible
    ''' </summary>
    Public Property DrawerCountChecksVisible As Boolean
        Get
            ' DrawerCountChecksVisible and DrawerCountChecksButtonVisible are distinct flags, so
            ' one can be False while the other is True.
            Return _DrawerCountChecksVisible
        End Get
        Set(ByVal value As Boolean)
            If _DrawerCountChecksVisible = value Then Exit Property
            _DrawerCountChecksVisible = value
            OnPropertyChanged(NameOf(DrawerCountChecksVisible))

        End Set
    End Property

    ''' <summary>
    ''' DrawerCountGiftCertificatesVisible
    ''' </summary>
    Public Property DrawerCountGiftCertificatesVisible As Boolean
        Get
            ' This gift certificates flag and DrawerCountGiftCertificatesButtonVisible keep
            ' separate fields and notify separately.
            Return _DrawerCountGiftCertificatesVisible
        End Get
        Set(ByVal value As Boolean)
            If _DrawerCountGiftCertificatesVisible = value Then Exit Property
            _DrawerCountGiftCertificatesVisible = value
            OnPropertyChanged(NameOf(DrawerCountGiftCertificatesVisible))

        End Set
    End Property

    ''' <summary>
    ''' DrawerStartAmountVisible
    ''' </summary>
    Public Property DrawerStartAmountVisible As Boolean
        Get
            ' DrawerStartAmountVisible and DrawerStartAmountPromptEnabled hold different state.
            ' Showing the start amount does not change whether the prompt is enabled, and the
            ' reverse holds too.
            Return _DrawerStartAmountVisible
        End Get
        Set(ByVal value As Boolean)

            If _DrawerStartAmountVisible = value Then
                Exit Property
            End If
            _DrawerStartAmountVisible = value
            OnPropertyChanged(NameOf(DrawerStartAmountVisible))

        End Set
    End Property

    ''' <summary>
    ''' DrawerStartAmountErrorVisible
    ''' </summary>
    Public Property DrawerStartAmountErrorVisible As Boolean
        Get
            ' DrawerStartAmountErrorVisible is not computed from DrawerStartAmountText. The setter
            ' stores whatever it is given, so the error flag stays True until some caller sets it
            ' back to False.
            Return _DrawerStartAmountErrorVisible
        End Get
        Set(ByVal value As Boolean)

            If _DrawerStartAmountErrorVisible = value Then
                Exit Property
            End If
            _DrawerStartAmountErrorVisible = value
            OnPropertyChanged(NameOf(DrawerStartAmountErrorVisible))

        End Set
    End Property

    ''' <summary>
    ''' ExternalApp2Visible
    ''' </summary>
    Public Property ExternalApp2Visible As Boolean
        Get
            ' ExternalApp2Visible, ExternalApp2Text and ExternalApp2Command are set separately, so
            ' the entry can be visible while its text or command is still Nothing.
            Return _ExternalApp2Visible
        End Get
        Set(ByVal value As Boolean)
            If _ExternalApp2Visible = value Then
                Exit Property
            End If
            _ExternalApp2Visible = value
            OnPropertyChanged(NameOf(ExternalApp2Visible))
        End Set
    End Property

    ''' <summary>
    ''' ExternalApp3Visible
    ''' </summary>
    Public Property ExternalApp3Visible As Boolean
        Get
            ' ExternalApp3Visible has its own field and guard, matching the first two external-app
            ' flags without sharing state with them.
            Return _ExternalApp3Visible
        End Get
        Set(ByVal value As Boolean)
            If _ExternalApp3Visible = value Then
                Exit Property
            End If
            _ExternalApp3Visible = value
            OnPropertyChanged(NameOf(ExternalApp3Visible))
        End Set
    End Property




    ''' <summary>
    ''' EndShiftVisible
    ''' </summary>
    Public Property EndShiftVisible As Boolean
        Get
            ' EndShiftVisible is independent of EndShiftMessage. The message can change while the
            ' flag is False, and each change is reported under its own name.
            Return _EndShiftVisible
        End Get
        Set(ByVal value As Boolean)
            If _EndShiftVisible = value Then
                Exit Property
            End If
            _EndShiftVisible = value
            OnPropertyChanged(NameOf(EndShiftVisible))
        End Set
    End Property

    ''' <summary>
    ''' EmployeeBankDepositConfirmVisible
    ''' </summary>
    Public Property EmployeeBankDepositConfirmVisible As Boolean
        Get
            ' EmployeeBankDepositConfirmVisible, EmployeeBankDepositVisible and
            ' EmployeeBankDepositErrorVisible can all be True together, because no setter here
            ' clears the others.
            Return _EmployeeBankDepositConfirmVisible
        End Get
        Set(ByVal value As Boolean)
            If _EmployeeBankDepositConfirmVisible = value Then Exit Property
            _EmployeeBankDepositConfirmVisible = value
            OnPropertyChanged(NameOf(EmployeeBankDepositConfirmVisible))
        End Set
    End Property

    ''' <summary>
    ''' EmployeeBankDepositVisible
    ''' </summary>
    Public Property EmployeeBankDepositVisible As Boolean
        Get
            ' The deposit flag reports only its own name. A view showing the deposit panel gets no
            ' notification for the confirm or error flags when this one changes.
            Return _EmployeeBankDepositVisible
        End Get
        Set(ByVal value As Boolean)
            If _EmployeeBankDepositVisible = value Then Exit Property
            _EmployeeBankDepositVisible = value
            OnPropertyChanged(NameOf(EmployeeBankDepositVisible))
        End Set
    End Property

    ''' <summary>
    ''' EmployeeBankDepositErrorVisible
    ''' </summary>
    Public Property EmployeeBankDepositErrorVisible As Boolean
        Get
            Return _EmployeeBankDepositErrorVisible
        End Get
        Set(ByVal value As Boolean)
            ' Trace: setting the error flag True twice in a row notifies once. The second call
            ' meets True = True and leaves.
            If _EmployeeBankDepositErrorVisible = value Then Exit Property
            _EmployeeBankDepositErrorVisible = value
            OnPropertyChanged(NameOf(EmployeeBankDepositErrorVisible))
        End Set
    End Property


    ''' <summary>
    ''' CashDropDrawerSelectVisible
    ''' </summary>
    Public Property CashDropDrawerSelectVisible As Boolean
        Get
            ' CashDropDrawerSelectVisible returns its field without checking CashDropsVisible, so
            ' it can read True while the cash drops flag is False.
            Return _CashDropDrawerSelectVisible
        End Get
        Set(ByVal value As Boolean)
            If _CashDropDrawerSelectVisible = value Then Exit Property
            _CashDropDrawerSelectVisible = value
            OnPropertyChanged(NameOf(CashDropDrawerSelectVisible))
        End Set
    End Property


    ''' <summary>
    ''' CashDropsDeleteConfirmationVisible
    ''' </summary>
    Public Property CashDropsDeleteConfirmationVisible As Boolean
        Get
            ' The delete confirmation flag is stored on its own. Setting it True does not change
            ' CashDropsVisible or the drawer select flag.
            Return _CashDropsDeleteConfirmationVisible
        End Get
        Set(ByVal value As Boolean)
            If _CashDropsDeleteConfirmationVisible = value Then Exit Property
            _CashDropsDeleteConfirmationVisible = value
            OnPropertyChanged(NameOf(CashDropsDeleteConfirmationVisible))
        End Set
    End Property

    ''' <summary>
    ''' CashDropErrorVisible
    ''' </summary>
    Public Property CashDropErrorVisible As Boolean
        Get
            ' CashDropErrorVisible is a plain flag. No message is tied to it here, and
            ' CashDropText changes on its own.
            Return _CashDropErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _CashDropErrorVisible = value Then Exit Property
            _CashDropErrorVisible = value
            OnPropertyChanged(NameOf(CashDropErrorVisible))
        End Set
    End Property


    ''' <summary>
    ''' DrawerCountChecksButtonVisible
    ''' </summary>
    Public Property DrawerCountChecksButtonVisible As Boolean
        Get
            ' DrawerCountChecksButtonVisible only reports itself, so the checks section flag above
            ' keeps its value whatever this button flag does.
            Return _DrawerCountChecksButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _DrawerCountChecksButtonVisible = value Then Exit Property
            _DrawerCountChecksButtonVisible = value
            OnPropertyChanged(NameOf(DrawerCountChecksButtonVisible))
        End Set
    End Property

    ''' <summary>
    ''' DrawerCountGiftCertificatesButtonVisible
    ''' </summary>
    Public Property DrawerCountGiftCertificatesButtonVisible As Boolean
        Get
            ' The gift certificates button flag follows the one-line guard. A repeated False or
            ' True set exits before the store.
            Return _DrawerCountGiftCertificatesButtonVisible
        End Get
        Set(ByVal value As Boolean)
            If _DrawerCountGiftCertificatesButtonVisible = value Then Exit Property
            _DrawerCountGiftCertificatesButtonVisible = value
            OnPropertyChanged(NameOf(DrawerCountGiftCertificatesButtonVisible))
        End Set
    End Property



    ''' <summary>
    ''' DrawerCountAmountErrorVisible
    ''' </summary>
    Public Property DrawerCountAmountErrorVisible As Boolean
        Get
            ' DrawerCountAmountErrorVisible and DrawerCountAmountBackground are separate. Raising
            ' the error flag does not change the background string.
            Return _DrawerCountAmountErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _DrawerCountAmountErrorVisible = value Then Exit Property
            _DrawerCountAmountErrorVisible = value
            OnPropertyChanged(NameOf(DrawerCountAmountErrorVisible))
        End Set
    End Property

    ''' <summary>
    ''' DrawerCountIDErrorVisible
    ''' </summary>
    Public Property DrawerCountIDErrorVisible As Boolean
        Get
            ' DrawerCountIDErrorVisible is paired with nothing in these setters.
            ' DrawerCountIDBackground is stored and notified on its own.
            Return _DrawerCountIDErrorVisible
        End Get
        Set(ByVal value As Boolean)
            If _DrawerCountIDErrorVisible = value Then Exit Property
            _DrawerCountIDErrorVisible = value
            OnPropertyChanged(NameOf(DrawerCountIDErrorVisible))
        End Set
    End Property

    ''' <summary>
    ''' DrawerResetSelectDrawerVisible
    ''' </summary>
    Public Property DrawerResetSelectDrawerVisible As Boolean
        Get
            ' DrawerResetSelectDrawerVisible is a flag only. ResetDrawerButtonPathData, declared
            ' further down, does not depend on it.
            Return _DrawerResetSelectDrawerVisible
        End Get
        Set(ByVal value As Boolean)
            If _DrawerResetSelectDrawerVisible = value Then Exit Property
            _DrawerResetSelectDrawerVisible = value
            OnPropertyChanged(NameOf(DrawerResetSelectDrawerVisible))
        End Set
    End Property

    ''' <summary>
    ''' SystemVisible
    ''' </summary>
    Public Property SystemVisible As Boolean
        Get
            ' SystemVisible and ShutDownVisible have their own fields, so hiding one leaves the
            ' other as it was.
            Return _SystemVisible
        End Get
        Set(ByVal value As Boolean)
            If _SystemVisible = value Then
                Exit Property
            End If
            _SystemVisible = value
            OnPropertyChanged(NameOf(SystemVisible))
        End Set
    End Property

    ''' <summary>
    ''' ShutDownVisible
    ''' </summary>
    Public Property ShutDownVisible As Boolean
        Get
            Return _ShutDownVisible
        End Get
        Set(ByVal value As Boolean)
            If _ShutDownVisible = value Then
                Exit Property
            End If
            _ShutDownVisible = value
            OnPropertyChanged(NameOf(ShutDownVisible))
        End Set
    End Property


    ''' <summary>
    ''' MenuItemCountersVisible
    ''' </summary>
    Public Property MenuItemCountersVisible As Boolean
        Get
            ' MenuItemCountersVisible, ClearMenuItemCountersVisible and NewMenuItemCounterVisible
            ' are separate flags. No rule here keeps at most one of them True.
            Return _MenuItemCountersVisible
        End Get
        Set(ByVal value As Boolean)
            If _MenuItemCountersVisible = value Then
                Exit Property
            End If
            _MenuItemCountersVisible = value
            OnPropertyChanged(NameOf(MenuItemCountersVisible))
        End Set
    End Property

    ''' <summary>
    ''' ClearMenuItemCountersVisible
    ''' </summary>
    Public Property ClearMenuItemCountersVisible As Boolean
        Get
            Return _ClearMenuItemCountersVisible
        End Get
        Set(ByVal value As Boolean)
            If _ClearMenuItemCountersVisible = value Then
                Exit Property
            End If
            _ClearMenuItemCountersVisible = value
            OnPropertyChanged(NameOf(ClearMenuItemCountersVisible))
        End Set
    End Property
    ''' <summary>
    ''' NewMenuItemCounterVisible
    ''' </summary>
    Public Property NewMenuItemCounterVisible As Boolean
        Get
            ' NewMenuItemCounterVisible returns its field directly. Its value stays as it is when
            ' the counters flag above is switched off.
            Return _NewMenuItemCounterVisible
        End Get
        Set(ByVal value As Boolean)
            If _NewMenuItemCounterVisible = value Then
                Exit Property
            End If
            _NewMenuItemCounterVisible = value
            OnPropertyChanged(NameOf(NewMenuItemCounterVisible))
        End Set
    End Property


    ''' <summary>
    ''' PrivateLogoImagePath
    ''' </summary>
    Public Property PrivateLogoImagePath As String
        Get
            ' A string field starts as Nothing unless it is initialised, so a binding that reads
            ' PrivateLogoImagePath before any set receives Nothing rather than an empty string.
            Return _PrivateLogoImagePath
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals compares ordinally and case-sensitively. It treats two
            ' Nothing values as equal, so it works while the field is still Nothing. Nothing and
            ' an empty string count as different, so switching between them raises a notification.
            ' A change only in letter case also raises one.
            If String.Equals(_PrivateLogoImagePath,value) Then
                Exit Property
            End If
            ' The path is stored as given. It is not trimmed, not checked for an existing file,
            ' and its separators are not changed. An empty string is stored and notified like any
            ' other value.
            _PrivateLogoImagePath = value
            OnPropertyChanged(NameOf(PrivateLogoImagePath))
        End Set
    End Property

    ''' <summary>
    ''' WeatherImagePathData1
    ''' </summary>
    Public Property WeatherImagePathData1 As String
        Get
            ' WeatherImagePathData1 to WeatherImagePathData6 share no array or index. Each slot is
            ' set and notified under its own name, so filling them all takes separate sets.
            Return _WeatherImagePathData1
        End Get
        Set(ByVal value As String)
            ' The same null-safe, case-sensitive comparison applies here, so setting the same path
            ' again raises nothing.
            If String.Equals(_WeatherImagePathData1,value) Then
                Exit Property
            End If
            _WeatherImagePathData1 = value
            OnPropertyChanged(NameOf(WeatherImagePathData1))
        End Set
    End Property

    ''' <summary>
    ''' WeatherImagePathData2
    ''' </summary>
    Public Property WeatherImagePathData2 As String
        Get
            Return _WeatherImagePathData2
        End Get
        Set(ByVal value As String)
            ' Trace: with the field holding "x", setting "x" again makes String.Equals return True
            ' and the setter exits. Setting "y" returns False, so "y" is stored and the name is
            ' reported.
            If String.Equals(_WeatherImagePathData2,value) Then
                Exit Property
            End If
            _WeatherImagePathData2 = value
            OnPropertyChanged(NameOf(WeatherImagePathData2))
        End Set
    End Property

    ''' <summary>
    ''' WeatherImagePathData3
    ''' </summary>
    Public Property WeatherImagePathData3 As String
        Get
            Return _WeatherImagePathData3
        End Get
        Set(ByVal value As String)
            If String.Equals(_WeatherImagePathData3,value) Then
                Exit Property
            End If
            _WeatherImagePathData3 = value
            OnPropertyChanged(NameOf(WeatherImagePathData3))
        End Set
    End Property

    ''' <summary>
    ''' WeatherImagePathData4
    ''' </summary>
    Public Property WeatherImagePathData4 As String
        Get
            Return _WeatherImagePathData4
        End Get
        Set(ByVal value As String)
            ' Slot four is compared only with its own field. The same path held in another weather
            ' slot does not stop a notification here.
            If String.Equals(_WeatherImagePathData4,value) Then
                Exit Property
            End If
            _WeatherImagePathData4 = value
            OnPropertyChanged(NameOf(WeatherImagePathData4))
        End Set
    End Property

    ''' <summary>
    ''' WeatherImagePathData5
    ''' </summary>
    Public Property WeatherImagePathData5 As String
        Get
            Return _WeatherImagePathData5
        End Get
        Set(ByVal value As String)
            If String.Equals(_WeatherImagePathData5,value) Then
                Exit Property
            End If
            ' The field takes the string given. Later reads of WeatherImagePathData5 return that
            ' same value until another set replaces it.
            _WeatherImagePathData5 = value
            OnPropertyChanged(NameOf(WeatherImagePathData5))
        End Set
    End Property

    ''' <summary>
    ''' WeatherImagePathData6
    ''' </summary>
    Public Property WeatherImagePathData6 As String
        Get
            Return _WeatherImagePathData6
        End Get
        Set(ByVal value As String)
            If String.Equals(_WeatherImagePathData6,value) Then
                Exit Property
            End If
            ' Setting Nothing after a path counts as a change, so the field becomes Nothing and a
            ' notification is raised.
            _WeatherImagePathData6 = value
            OnPropertyChanged(NameOf(WeatherImagePathData6))
        End Set
    End Property

    ''' <summary>
    ''' ExternalApp1Text
    ''' </summary>
    Public Property ExternalApp1Text As String
        Get
            ' ExternalApp1Text is stored without checks. It can be Nothing or empty while
            ' ExternalApp1Visible is True, and nothing here prevents that.
            Return _ExternalApp1Text
        End Get
        Set(ByVal value As String)
            If String.Equals(_ExternalApp1Text, value) Then
                Exit Property
            End If
            _ExternalApp1Text = value
            OnPropertyChanged(NameOf(ExternalApp1Text))
        End Set
    End Property

    ''' <summary>
    ''' ExternalApp1Command
    ''' </summary>
    Public Property ExternalApp1Command As String
        Get
            ' The getter returns the command string exactly as stored. Nothing in this code runs
            ' it or checks its form.
            Return _ExternalApp1Command
        End Get
        Set(ByVal value As String)
            ' Only an exact ordinal match counts as unchanged, so a command that differs only by
            ' case or surrounding spaces raises a notification.
            If String.Equals(_ExternalApp1Command, value) Then
                Exit Property
            End If
            _ExternalApp1Command = value
            OnPropertyChanged(NameOf(ExternalApp1Command))
        End Set
    End Property

    ''' <summary>
    ''' ExternalApp2Text
    ''' </summary>
    Public Property ExternalApp2Text As String
        Get
            Return _ExternalApp2Text
        End Get
        Set(ByVal value As String)
            ' ExternalApp2Text and ExternalApp2Command change independently. Updating one reports
            ' only its own name.
            If String.Equals(_ExternalApp2Text, value) Then
                Exit Property
            End If
            _ExternalApp2Text = value
            OnPropertyChanged(NameOf(ExternalApp2Text))
        End Set
    End Property

    ''' <summary>
    ''' ExternalApp2Command
    ''' </summary>
    Public Property ExternalApp2Command As String
        Get
            Return _ExternalApp2Command
        End Get
        Set(ByVal value As String)
            If String.Equals(_ExternalApp2Command, value) Then
                Exit Property
            End If
            _ExternalApp2Command = value
            OnPropertyChanged(NameOf(ExternalApp2Command))
        End Set
    End Property

    ''' <summary>
    ''' ExternalApp3Text
    ''' </summary>
    Public Property ExternalApp3Text As String
        Get
            Return _ExternalApp3Text
        End Get
        Set(ByVal value As String)
            ' ExternalApp3Text uses the same ordinal guard, and its value has no bearing on
            ' ExternalApp3Visible.
            If String.Equals(_ExternalApp3Text, value) Then
                Exit Property
            End If
            _ExternalApp3Text = value
            OnPropertyChanged(NameOf(ExternalApp3Text))
        End Set
    End Property

    ''' <summary>
    ''' ExternalApp3Command
    ''' </summary>
    Public Property ExternalApp3Command As String
        Get
            Return _ExternalApp3Command
        End Get
        Set(ByVal value As String)
            ' The third command string is stored as given, with the same exact-match rule as the
            ' other commands.
            If String.Equals(_ExternalApp3Command, value) Then
                Exit Property
            End If
            _ExternalApp3Command = value
            OnPropertyChanged(NameOf(ExternalApp3Command))
        End Set
    End Property

    ''' <summary>
    ''' DrawerStartAmountText
    ''' </summary>
    Public Property DrawerStartAmountText As String
        Get
            ' DrawerStartAmountText holds the amount as text. The setter does no parsing, so
            ' non-numeric input is stored and notified like any other string, and
            ' DrawerStartAmountErrorVisible is not touched.
            Return _DrawerStartAmountText
        End Get
        Set(ByVal value As String)
            ' An exact ordinal comparison means that "5" and "5.00" count as different values, and
            ' each raises a notification.
            If String.Equals(_DrawerStartAmountText, value) Then
                Exit Property
            End If
            _DrawerStartAmountText = value
            OnPropertyChanged(NameOf(DrawerStartAmountText))
        End Set
    End Property


    ''' <summary>
    ''' EndShiftMessage
    ''' </summary>
    Public Property EndShiftMessage As String
        Get
            ' EndShiftMessage is returned as stored. A Nothing message stays Nothing until a
            ' caller assigns one.
            Return _EndShiftMessage
        End Get
        Set(ByVal value As String)
            If String.Equals(_EndShiftMessage, value) Then
                Exit Property
            End If
            _EndShiftMessage = value
            OnPropertyChanged(NameOf(EndShiftMessage))
        End Set
    End Property


    ''' <summary>
    ''' PracticeModeHeaderText
    ''' </summary>
    Public Property PracticeModeHeaderText As String
        Get
            Return _PracticeModeHeaderText
        End Get
        Set(ByVal value As String)
            ' PracticeModeHeaderText and PracticeModeButtonText are separate strings, so changing
            ' the header leaves the button text as it was.
            If String.Equals(_PracticeModeHeaderText, value) Then
                Exit Property
            End If
            _PracticeModeHeaderText = value
            OnPropertyChanged(NameOf(PracticeModeHeaderText))
        End Set
    End Property

    ''' <summary>
    ''' PracticeModeButtonText
    ''' </summary>
    Public Property PracticeModeButtonText As String
        Get
            Return _PracticeModeButtonText
        End Get
        Set(ByVal value As String)
            If String.Equals(_PracticeModeButtonText, value) Then
                Exit Property
            End If
            _PracticeModeButtonText = value
            OnPropertyChanged(NameOf(PracticeModeButtonText))
        End Set
    End Property

    ''' <summary>
    ''' WindowsStartupHeaderText
    ''' </summary>
    Public Property WindowsStartupHeaderText As String
        Get
            Return _WindowsStartupHeaderText
        End Get
        Set(ByVal value As String)
            ' WindowsStartupHeaderText and WindowsStartupButtonText are stored apart. Each needs
            ' its own set to update the view.
            If String.Equals(_WindowsStartupHeaderText, value) Then
                Exit Property
            End If
            _WindowsStartupHeaderText = value
            OnPropertyChanged(NameOf(WindowsStartupHeaderText))
        End Set
    End Property

    ''' <summary>
    ''' DrawerStartAmountHeaderText
    ''' </summary>
    Public Property DrawerStartAmountHeaderText As String
        Get
            Return _DrawerStartAmountHeaderText
        End Get
        Set(ByVal value As String)
            ' DrawerStartAmountHeaderText is a plain label string, compared ordinally like the
            ' other texts and independent of the start amount flags.
            If String.Equals(_DrawerStartAmountHeaderText, value) Then
                Exit Property
            End If
            _DrawerStartAmountHeaderText = value
            OnPropertyChanged(NameOf(DrawerStartAmountHeaderText))
        End Set
    End Property
    ''' <summary>
    ''' DrawerStartAmountPromptEnabled
    ''' </summary>
    Public Property DrawerStartAmountPromptEnabled As Boolean
        Get
            ' This Boolean uses the same = guard as the flags above. Its value is False unless its
            ' field is initialised or a caller sets it.
            Return _DrawerStartAmountPromptEnabled
        End Get
        Set(ByVal value As Boolean)
            If _DrawerStartAmountPromptEnabled = value Then
                Exit Property
            End If
            _DrawerStartAmountPromptEnabled = value
            OnPropertyChanged(NameOf(DrawerStartAmountPromptEnabled))
        End Set
    End Property

    ''' <summary>
    ''' DrawerStartAmountButtonText
    ''' </summary>
    Public Property DrawerStartAmountButtonText As String
        Get
            Return _DrawerStartAmountButtonText
        End Get
        Set(ByVal value As String)
            ' DrawerStartAmountButtonText changes nothing but its own field. The prompt flag above
            ' does not switch it.
            If String.Equals(_DrawerStartAmountButtonText, value) Then
                Exit Property
            End If
            _DrawerStartAmountButtonText = value
            OnPropertyChanged(NameOf(DrawerStartAmountButtonText))
        End Set
    End Property

    ''' <summary>
    ''' WindowsStartupButtonText
    ''' </summary>
    Public Property WindowsStartupButtonText As String
        Get
            Return _WindowsStartupButtonText
        End Get
        Set(ByVal value As String)
            If String.Equals(_WindowsStartupButtonText, value) Then
                Exit Property
            End If
            _WindowsStartupButtonText = value
            OnPropertyChanged(NameOf(WindowsStartupButtonText))
        End Set
    End Property


    ''' <summary>
    ''' EventPricingSelectedText
    ''' </summary>
    Public Property EventPricingSelectedText As String
        Get
            ' EventPricingSelectedText is stored as given. Nothing here checks it against a set of
            ' allowed choices.
            Return _EventPricingSelectedText
        End Get
        Set(ByVal value As String)
            If String.Equals(_EventPricingSelectedText, value) Then
                Exit Property
            End If
            _EventPricingSelectedText = value
            OnPropertyChanged(NameOf(EventPricingSelectedText))
        End Set
    End Property

    ''' <summary>
    ''' EmployeeBankDepositText
    ''' </summary>
    Public Property EmployeeBankDepositText As String
        Get
            ' EmployeeBankDepositText holds text only. No amount is parsed from it, and the
            ' deposit error flag is not set from it.
            Return _EmployeeBankDepositText
        End Get
        Set(ByVal value As String)
            If String.Equals(_EmployeeBankDepositText, value) Then
                Exit Property
            End If
            _EmployeeBankDepositText = value
            OnPropertyChanged(NameOf(EmployeeBankDepositText))
        End Set
    End Property

    ''' <summary>
    ''' CashDropText
    ''' </summary>
    Public Property CashDropText As String
        Get
            Return _CashDropText
        End Get
        Set(ByVal value As String)
            ' CashDropText is guarded ordinally. Assigning the same text after a cash drop raises
            ' no second notification.
            If String.Equals(_CashDropText, value) Then
                Exit Property
            End If
            _CashDropText = value
            OnPropertyChanged(NameOf(CashDropText))
        End Set
    End Property

    ''' <summary>
    ''' ResetDrawerButtonPathData
    ''' </summary>
    Public Property ResetDrawerButtonPathData As String
        Get
            ' ResetDrawerButtonPathData is passed through untouched, so whatever reads it receives
            ' exactly the stored characters.
            Return _ResetDrawerButtonPathData
        End Get
        Set(ByVal value As String)
            If String.Equals(_ResetDrawerButtonPathData, value) Then
                Exit Property
            End If
            _ResetDrawerButtonPathData = value
            OnPropertyChanged(NameOf(ResetDrawerButtonPathData))
        End Set
    End Property

    ''' <summary>
    ''' DrawerCountAmountBackground
    ''' </summary>
    Public Property DrawerCountAmountBackground As String
        Get
            ' DrawerCountAmountBackground holds a string, not a brush or colour object. No
            ' conversion happens in this setter, so a value that cannot be converted is still
            ' stored and notified.
            Return _DrawerCountAmountBackground
        End Get
        Set(ByVal value As String)
            ' The comparison is case-sensitive, so values that differ only in letter case count as
            ' a change and notify the view.
            If String.Equals(_DrawerCountAmountBackground, value) Then
                Exit Property
            End If
            _DrawerCountAmountBackground = value
            OnPropertyChanged(NameOf(DrawerCountAmountBackground))
        End Set
    End Property

    ''' <summary>
    ''' DrawerCountIDBackground
    ''' </summary>
    Public Property DrawerCountIDBackground As String
        Get
            ' DrawerCountIDBackground uses the same pass-through storage and is independent of the
            ' amount background.
            Return _DrawerCountIDBackground
        End Get
        Set(ByVal value As String)
            If String.Equals(_DrawerCountIDBackground, value) Then
                Exit Property
            End If
            _DrawerCountIDBackground = value
            OnPropertyChanged(NameOf(DrawerCountIDBackground))
        End Set
    End Property

    ''' <summary>
    ''' DrawerCountNumberPadHeaderText
    ''' </summary>
    Public Property DrawerCountNumberPadHeaderText As String
        Get
            Return _DrawerCountNumberPadHeaderText
        End Get
        Set(ByVal value As String)
            ' DrawerCountNumberPadHeaderText can be changed while the count flags are hidden. The
            ' new header is reported right away regardless of visibility.
            If String.Equals(_DrawerCountNumberPadHeaderText, value) Then
                Exit Property
            End If
            _DrawerCountNumberPadHeaderText = value
            OnPropertyChanged(NameOf(DrawerCountNumberPadHeaderText))
        End Set
    End Property

    ''' <summary>
    ''' CashDrawerReportText
    ''' </summary>
    Public Property CashDrawerReportText As String
        Get
            Return _CashDrawerReportText
        End Get
        Set(ByVal value As String)
            ' String.Equals returns at once for the same reference or for strings of different
            ' lengths. For two equal but separate strings it compares them character by character
            ' before exiting.
            If String.Equals(_CashDrawerReportText, value) Then
                Exit Property
            End If
            _CashDrawerReportText = value
            OnPropertyChanged(NameOf(CashDrawerReportText))
        End Set
    End Property

    ''' <summary>
    ''' DrawerCountAmountText
    ''' </summary>
    Public Property DrawerCountAmountText As String
        Get
            Return _DrawerCountAmountText
        End Get
        Set(ByVal value As String)
            ' Only an exact ordinal match skips the notification. Text that looks the same but is
            ' formatted differently still refreshes the view.
            If String.Equals(_DrawerCountAmountText, value) Then
                Exit Property
            End If
            ' The amount text is stored before the notification, so a handler that reads
            ' DrawerCountAmountText gets the new string, not the previous one.
            _DrawerCountAmountText = value
            OnPropertyChanged(NameOf(DrawerCountAmountText))
        End Set
    End Property

#End Region


End Class
