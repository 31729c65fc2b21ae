' Keeps the on-screen keyboard labels and a group of shared setting values for the abstract base
' view model, all as bindable properties that raise PropertyChanged through ObservableObject only
' when the stored value actually changes. SetKeyboardMap builds the labels: it looks up each
' English key in Dataservice.KeyboardMapList through DisplayTextFromEnglishText, stores the
' result, then calls SetKeyboardButtons. SetKeyboardButtons upper- or lower-cases those stored
' labels according to IsCapsLock and sets the caps lock icon and colour. IsCapsLock is a plain
' field, so changing it has no effect on the view until SetKeyboardButtons runs again. Each method
' logs exceptions through ErrorLog and swallows them instead of passing them to the caller.
Imports System.Windows.Input
Imports LormeTia
Imports CommunityToolkit.Mvvm.ComponentModel
Imports SettingsHelpers

Namespace ViewModels.Base
    Partial Public MustInherit Class BaseViewModel
        Inherits ObservableObject
#Region "Caps Lock"

        ''' <summary>
        ''' This is a public field, not a property, so assigning it raises no PropertyChanged and
        ''' recases nothing; whoever flips it must then call SetKeyboardButtons for the labels,
        ''' CapsIcon and CapsLockForeground to follow. Its default of False gives lower-case labels.
        ''' </summary>
        Public IsCapsLock As Boolean

#End Region

#Region "Keyboard Mapping"

#Region "Keyboard Display"

        ''' <summary>
        ''' Holds Nothing until SetKeyboardMap runs, and SetKeyboardButtons needs it to be
        ''' non-Nothing.
        ''' </summary>
        Private _Button_E_Text As String

        ''' <summary>
        ''' The value passes through two stages: SetKeyboardMap stores the mapped display text, then
        ''' SetKeyboardButtons replaces it with its upper- or lower-case form.
        ''' </summary>
        Public Property Button_E_Text As String
            Get
                Return _Button_E_Text
            End Get
            Set(value As String)
                ' Ordinal comparison means only an exact character-for-character match suppresses
                ' the notification: "e" followed by "E" counts as a change and notifies, while
                ' setting "e" twice notifies once.
                If String.Equals(_Button_E_Text, value, StringComparison.Ordinal) Then Return
                _Button_E_Text = value
                ' NameOf ties the notified name to the property, so renaming the property cannot
                ' leave bindings listening for a stale name.
                OnPropertyChanged(NameOf(Button_E_Text))
            End Set
        End Property

        ''' <summary>
        ''' Every letter key from here through M follows the same pattern as E: its own string
        ''' field, and a setter that compares ordinally before notifying.
        ''' </summary>
        Private _Button_R_Text As String

        Public Property Button_R_Text As String
            Get
                Return _Button_R_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_R_Text, value, StringComparison.Ordinal) Then Return
                _Button_R_Text = value
                OnPropertyChanged(NameOf(Button_R_Text))
            End Set
        End Property

        Private _Button_T_Text As String

        Public Property Button_T_Text As String
            Get
                Return _Button_T_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_T_Text, value, StringComparison.Ordinal) Then Return
                _Button_T_Text = value
                OnPropertyChanged(NameOf(Button_T_Text))
            End Set
        End Property

        Private _Button_Y_Text As String

        Public Property Button_Y_Text As String
            Get
                Return _Button_Y_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_Y_Text, value, StringComparison.Ordinal) Then Return
                _Button_Y_Text = value
                OnPropertyChanged(NameOf(Button_Y_Text))
            End Set
        End Property

        Private _Button_U_Text As String

        Public Property Button_U_Text As String
            Get
                Return _Button_U_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_U_Text, value, StringComparison.Ordinal) Then Return
                _Button_U_Text = value
                OnPropertyChanged(NameOf(Button_U_Text))
            End Set
        End Property

        Private _Button_I_Text As String

        Public Property Button_I_Text As String
            Get
                Return _Button_I_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_I_Text, value, StringComparison.Ordinal) Then Return
                _Button_I_Text = value
                OnPropertyChanged(NameOf(Button_I_Text))
            End Set
        End Property

        Private _Button_O_Text As String

        Public Property Button_O_Text As String
            Get
                Return _Button_O_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_O_Text, value, StringComparison.Ordinal) Then Return
                _Button_O_Text = value
                OnPropertyChanged(NameOf(Button_O_Text))
            End Set
        End Property

        Private _Button_P_Text As String

        Public Property Button_P_Text As String
            Get
                Return _Button_P_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_P_Text, value, StringComparison.Ordinal) Then Return
                _Button_P_Text = value
                OnPropertyChanged(NameOf(Button_P_Text))
            End Set
        End Property

        ''' <summary>
        ''' The A through L keys come in the same order here as in SetKeyboardMap and
        ''' SetKeyboardButtons. A key added in one place must also be added in the other two, or its
        ''' label is never filled or never recased.
        ''' </summary>
        Private _Button_A_Text As String

        Public Property Button_A_Text As String
            Get
                Return _Button_A_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_A_Text, value, StringComparison.Ordinal) Then Return
                _Button_A_Text = value
                OnPropertyChanged(NameOf(Button_A_Text))
            End Set
        End Property

        Private _Button_S_Text As String

        Public Property Button_S_Text As String
            Get
                Return _Button_S_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_S_Text, value, StringComparison.Ordinal) Then Return
                _Button_S_Text = value
                OnPropertyChanged(NameOf(Button_S_Text))
            End Set
        End Property

        Private _Button_D_Text As String

        Public Property Button_D_Text As String
            Get
                Return _Button_D_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_D_Text, value, StringComparison.Ordinal) Then Return
                _Button_D_Text = value
                OnPropertyChanged(NameOf(Button_D_Text))
            End Set
        End Property

        Private _Button_F_Text As String

        Public Property Button_F_Text As String
            Get
                Return _Button_F_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_F_Text, value, StringComparison.Ordinal) Then Return
                _Button_F_Text = value
                OnPropertyChanged(NameOf(Button_F_Text))
            End Set
        End Property

        Private _Button_G_Text As String

        Public Property Button_G_Text As String
            Get
                Return _Button_G_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_G_Text, value, StringComparison.Ordinal) Then Return
                _Button_G_Text = value
                OnPropertyChanged(NameOf(Button_G_Text))
            End Set
        End Property

        Private _Button_H_Text As String

        Public Property Button_H_Text As String
            Get
                Return _Button_H_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_H_Text, value, StringComparison.Ordinal) Then Return
                _Button_H_Text = value
                OnPropertyChanged(NameOf(Button_H_Text))
            End Set
        End Property

        Private _Button_J_Text As String

        Public Property Button_J_Text As String
            Get
                Return _Button_J_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_J_Text, value, StringComparison.Ordinal) Then Return
                _Button_J_Text = value
                OnPropertyChanged(NameOf(Button_J_Text))
            End Set
        End Property

        Private _Button_K_Text As String

        Public Property Button_K_Text As String
            Get
                Return _Button_K_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_K_Text, value, StringComparison.Ordinal) Then Return
                _Button_K_Text = value
                OnPropertyChanged(NameOf(Button_K_Text))
            End Set
        End Property

        Private _Button_L_Text As String

        Public Property Button_L_Text As String
            Get
                Return _Button_L_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_L_Text, value, StringComparison.Ordinal) Then Return
                _Button_L_Text = value
                OnPropertyChanged(NameOf(Button_L_Text))
            End Set
        End Property

        ''' <summary>
        ''' Z through M complete the letter keys. Like the others, they hold whatever text the map
        ''' returns, which need not be a single letter.
        ''' </summary>
        Private _Button_Z_Text As String

        Public Property Button_Z_Text As String
            Get
                Return _Button_Z_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_Z_Text, value, StringComparison.Ordinal) Then Return
                _Button_Z_Text = value
                OnPropertyChanged(NameOf(Button_Z_Text))
            End Set
        End Property

        Private _Button_X_Text As String

        Public Property Button_X_Text As String
            Get
                Return _Button_X_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_X_Text, value, StringComparison.Ordinal) Then Return
                _Button_X_Text = value
                OnPropertyChanged(NameOf(Button_X_Text))
            End Set
        End Property

        Private _Button_C_Text As String

        Public Property Button_C_Text As String
            Get
                Return _Button_C_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_C_Text, value, StringComparison.Ordinal) Then Return
                _Button_C_Text = value
                OnPropertyChanged(NameOf(Button_C_Text))
            End Set
        End Property

        Private _Button_V_Text As String

        Public Property Button_V_Text As String
            Get
                Return _Button_V_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_V_Text, value, StringComparison.Ordinal) Then Return
                _Button_V_Text = value
                OnPropertyChanged(NameOf(Button_V_Text))
            End Set
        End Property

        Private _Button_B_Text As String

        Public Property Button_B_Text As String
            Get
                Return _Button_B_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_B_Text, value, StringComparison.Ordinal) Then Return
                _Button_B_Text = value
                OnPropertyChanged(NameOf(Button_B_Text))
            End Set
        End Property

        Private _Button_N_Text As String

        Public Property Button_N_Text As String
            Get
                Return _Button_N_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_N_Text, value, StringComparison.Ordinal) Then Return
                _Button_N_Text = value
                OnPropertyChanged(NameOf(Button_N_Text))
            End Set
        End Property

        Private _Button_M_Text As String

        Public Property Button_M_Text As String
            Get
                Return _Button_M_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_M_Text, value, StringComparison.Ordinal) Then Return
                _Button_M_Text = value
                OnPropertyChanged(NameOf(Button_M_Text))
            End Set
        End Property

        ''' <summary>
        ''' UD1 through UD5 take their labels from the symbols "%", "?", "*", "+" and "&gt;" in
        ''' SetKeyboardMap. With no map entry they show those symbols, which ToUpper and ToLower
        ''' leave as they are.
        ''' </summary>
        Private _Button_UD1_Text As String

        ''' <summary>
        ''' A mapped display text here is still recased by SetKeyboardButtons, so a letter mapped
        ''' onto this key changes case with caps lock.
        ''' </summary>
        Public Property Button_UD1_Text As String
            Get
                Return _Button_UD1_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_UD1_Text, value, StringComparison.Ordinal) Then Return
                _Button_UD1_Text = value
                OnPropertyChanged(NameOf(Button_UD1_Text))
            End Set
        End Property

        Private _Button_UD2_Text As String

        Public Property Button_UD2_Text As String
            Get
                Return _Button_UD2_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_UD2_Text, value, StringComparison.Ordinal) Then Return
                _Button_UD2_Text = value
                OnPropertyChanged(NameOf(Button_UD2_Text))
            End Set
        End Property

        Private _Button_UD3_Text As String

        Public Property Button_UD3_Text As String
            Get
                Return _Button_UD3_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_UD3_Text, value, StringComparison.Ordinal) Then Return
                _Button_UD3_Text = value
                OnPropertyChanged(NameOf(Button_UD3_Text))
            End Set
        End Property

        Private _Button_UD4_Text As String

        Public Property Button_UD4_Text As String
            Get
                Return _Button_UD4_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_UD4_Text, value, StringComparison.Ordinal) Then Return
                _Button_UD4_Text = value
                OnPropertyChanged(NameOf(Button_UD4_Text))
            End Set
        End Property

        Private _Button_UD5_Text As String

        Public Property Button_UD5_Text As String
            Get
                Return _Button_UD5_Text
            End Get
            Set(value As String)
                If String.Equals(_Button_UD5_Text, value, StringComparison.Ordinal) Then Return
                _Button_UD5_Text = value
                OnPropertyChanged(NameOf(Button_UD5_Text))
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Turns one English key into the label to show. It takes the first entry of
        ''' Dataservice.KeyboardMapList whose EnglishText equals the argument and returns that
        ''' entry's DisplayText. The If(..., englishText) form falls back to the argument when no
        ''' entry matches or when the matching DisplayText is Nothing. With no list, "q" comes back
        ''' as "q"; with an entry that maps "q" to another label, that label is returned.
        ''' </summary>
        Private Function DisplayTextFromEnglishText(ByVal englishText As String) As String

            Try
                ' A Nothing list means no mapping is loaded, so the English key itself becomes the
                ' label instead of the code taking the exception path.
                If Dataservice.KeyboardMapList Is Nothing Then Return englishText
                ' FirstOrDefault makes duplicate entries harmless: when several entries share an
                ' EnglishText, only the earliest in list order counts. The list is scanned again
                ' on every call, so one SetKeyboardMap run scans it 31 times, once per mapped key.
                Return If(Dataservice.KeyboardMapList.Where(Function(x) x.EnglishText = englishText).Select(Function(x) x.DisplayText).FirstOrDefault(), englishText)
            Catch ex As Exception
                ' If Dataservice itself is Nothing, or a list element is Nothing, the lookup
                ' throws. The error is logged here and the English text is still returned, so a
                ' non-Nothing argument always yields a non-Nothing label.
                ErrorLog.WriteErrorLog(ex)
                Return englishText
            End Try

        End Function

        ''' <summary>
        ''' Rebuilds every letter and UD label from the keyboard map, then applies caps lock casing.
        ''' Call it before the first SetKeyboardButtons call and again whenever the map list
        ''' changes, because it is what leaves every label non-Nothing.
        ''' </summary>
        Public Sub SetKeyboardMap()

            Try
                ' The digit keys get fixed text with no map lookup, and SetKeyboardButtons does
                ' not recase them.
                Button_1_Text = "1"
                Button_2_Text = "2"
                Button_3_Text = "3"
                Button_4_Text = "4"
                Button_5_Text = "5"
                Button_6_Text = "6"
                Button_7_Text = "7"
                Button_8_Text = "8"
                Button_9_Text = "9"
                Button_0_Text = "0"
                ' Each letter key is looked up by its lower-case English letter. Whether an
                ' upper-case EnglishText in the map also matches depends on how = compares strings
                ' in this project.
                Button_Q_Text = DisplayTextFromEnglishText("q")
                Button_W_Text = DisplayTextFromEnglishText("w")
                Button_E_Text = DisplayTextFromEnglishText("e")
                Button_R_Text = DisplayTextFromEnglishText("r")
                Button_T_Text = DisplayTextFromEnglishText("t")
                Button_Y_Text = DisplayTextFromEnglishText("y")
                Button_U_Text = DisplayTextFromEnglishText("u")
                Button_I_Text = DisplayTextFromEnglishText("i")
                Button_O_Text = DisplayTextFromEnglishText("o")
                Button_P_Text = DisplayTextFromEnglishText("p")
                Button_A_Text = DisplayTextFromEnglishText("a")
                Button_S_Text = DisplayTextFromEnglishText("s")
                Button_D_Text = DisplayTextFromEnglishText("d")
                Button_F_Text = DisplayTextFromEnglishText("f")
                Button_G_Text = DisplayTextFromEnglishText("g")
                Button_H_Text = DisplayTextFromEnglishText("h")
                Button_J_Text = DisplayTextFromEnglishText("j")
                Button_K_Text = DisplayTextFromEnglishText("k")
                Button_L_Text = DisplayTextFromEnglishText("l")
                Button_Z_Text = DisplayTextFromEnglishText("z")
                Button_X_Text = DisplayTextFromEnglishText("x")
                Button_C_Text = DisplayTextFromEnglishText("c")
                Button_V_Text = DisplayTextFromEnglishText("v")
                Button_B_Text = DisplayTextFromEnglishText("b")
                Button_N_Text = DisplayTextFromEnglishText("n")
                Button_M_Text = DisplayTextFromEnglishText("m")

                ' The five UD keys are looked up by these symbols, so a map entry whose
                ' EnglishText is "%" relabels UD1, "?" relabels UD2, and so on.
                Button_UD1_Text = DisplayTextFromEnglishText("%")
                Button_UD2_Text = DisplayTextFromEnglishText("?")
                Button_UD3_Text = DisplayTextFromEnglishText("*")
                Button_UD4_Text = DisplayTextFromEnglishText("+")
                Button_UD5_Text = DisplayTextFromEnglishText(">")

                ' Casing comes last because the lookups return whatever case the map stores.
                ' Without this call, a map that returns "Q" for "q" would leave an upper-case Q
                ' label even with caps lock off.
                SetKeyboardButtons()

            Catch ex As Exception
                ' Exceptions caught here come from the setters or their PropertyChanged handlers.
                ' Keys assigned before the failure keep their new text, later keys keep their old
                ' text, and the casing step is skipped.
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Recases every letter and UD label from its current text according to IsCapsLock, then
        ''' updates the caps lock indicator. Because it reads the labels it writes, repeated calls
        ''' give the same result: "A" stays "A" while caps lock is on. It needs every label already
        ''' set. A label that is still Nothing throws on ToUpper or ToLower, the catch logs the
        ''' error, and that key, every key after it and the indicator stay unchanged.
        ''' </summary>
        Public Sub SetKeyboardButtons()

            Try
                ' Example: with IsCapsLock True and a label of "q", ToUpper gives "Q" and the
                ' setter notifies; a second call sees "Q" already stored and the ordinal check
                ' suppresses the notification. ToUpper and ToLower follow the current culture, so
                ' a few letters can convert differently on other cultures.
                Button_Q_Text = If(IsCapsLock, Button_Q_Text.ToUpper(), Button_Q_Text.ToLower())
                Button_W_Text = If(IsCapsLock, Button_W_Text.ToUpper(), Button_W_Text.ToLower())
                Button_E_Text = If(IsCapsLock, Button_E_Text.ToUpper(), Button_E_Text.ToLower())
                Button_R_Text = If(IsCapsLock, Button_R_Text.ToUpper(), Button_R_Text.ToLower())
                Button_T_Text = If(IsCapsLock, Button_T_Text.ToUpper(), Button_T_Text.ToLower())
                Button_Y_Text = If(IsCapsLock, Button_Y_Text.ToUpper(), Button_Y_Text.ToLower())
                Button_U_Text = If(IsCapsLock, Button_U_Text.ToUpper(), Button_U_Text.ToLower())
                Button_I_Text = If(IsCapsLock, Button_I_Text.ToUpper(), Button_I_Text.ToLower())
                Button_O_Text = If(IsCapsLock, Button_O_Text.ToUpper(), Button_O_Text.ToLower())
                Button_P_Text = If(IsCapsLock, Button_P_Text.ToUpper(), Button_P_Text.ToLower())
                Button_A_Text = If(IsCapsLock, Button_A_Text.ToUpper(), Button_A_Text.ToLower())
                Button_S_Text = If(IsCapsLock, Button_S_Text.ToUpper(), Button_S_Text.ToLower())
                Button_D_Text = If(IsCapsLock, Button_D_Text.ToUpper(), Button_D_Text.ToLower())
                Button_F_Text = If(IsCapsLock, Button_F_Text.ToUpper(), Button_F_Text.ToLower())
                Button_G_Text = If(IsCapsLock, Button_G_Text.ToUpper(), Button_G_Text.ToLower())
                Button_H_Text = If(IsCapsLock, Button_H_Text.ToUpper(), Button_H_Text.ToLower())
                Button_J_Text = If(IsCapsLock, Button_J_Text.ToUpper(), Button_J_Text.ToLower())
                Button_K_Text = If(IsCapsLock, Button_K_Text.ToUpper(), Button_K_Text.ToLower())
                Button_L_Text = If(IsCapsLock, Button_L_Text.ToUpper(), Button_L_Text.ToLower())
                Button_Z_Text = If(IsCapsLock, Button_Z_Text.ToUpper(), Button_Z_Text.ToLower())
                Button_X_Text = If(IsCapsLock, Button_X_Text.ToUpper(), Button_X_Text.ToLower())
                Button_C_Text = If(IsCapsLock, Button_C_Text.ToUpper(), Button_C_Text.ToLower())
                Button_V_Text = If(IsCapsLock, Button_V_Text.ToUpper(), Button_V_Text.ToLower())
                Button_B_Text = If(IsCapsLock, Button_B_Text.ToUpper(), Button_B_Text.ToLower())
                Button_N_Text = If(IsCapsLock, Button_N_Text.ToUpper(), Button_N_Text.ToLower())
                Button_M_Text = If(IsCapsLock, Button_M_Text.ToUpper(), Button_M_Text.ToLower())
                ' For a symbol label such as "%", both branches return the same text, so these
                ' five lines only change anything when the map gives these keys letters.
                Button_UD1_Text = If(IsCapsLock, Button_UD1_Text.ToUpper(), Button_UD1_Text.ToLower())
                Button_UD2_Text = If(IsCapsLock, Button_UD2_Text.ToUpper(), Button_UD2_Text.ToLower())
                Button_UD3_Text = If(IsCapsLock, Button_UD3_Text.ToUpper(), Button_UD3_Text.ToLower())
                Button_UD4_Text = If(IsCapsLock, Button_UD4_Text.ToUpper(), Button_UD4_Text.ToLower())
                Button_UD5_Text = If(IsCapsLock, Button_UD5_Text.ToUpper(), Button_UD5_Text.ToLower())

                ' Chooses one of two vector path strings for the caps lock icon; the choice
                ' depends only on IsCapsLock.
                CapsIcon = If(IsCapsLock, "M23.963,20.834L17.5,9.64c-0.825-1.429-2.175-1.429-3,0L8.037,20.834c-0.825,1.429-0.15,2.598,1.5,2.598h12.926C24.113,23.432,24.788,22.263,23.963,20.834z", "M8.037,11.166L14.5,22.359c0.825,1.43,2.175,1.43,3,0l6.463-11.194c0.826-1.429,0.15-2.598-1.5-2.598H9.537C7.886,8.568,7.211,9.737,8.037,11.166z")
                ' The foreground is a colour name held as text, "Yellow" while caps lock is on and
                ' "White" otherwise, so the view must turn the name into a colour.
                CapsLockForeground = If(IsCapsLock, "Yellow", "White")
            Catch ex As Exception
                ' Errors are logged and swallowed, so the view keeps whatever labels were already
                ' updated before the failure.
                ErrorLog.WriteErrorLog(ex)
            End Try

        End Sub

#End Region

#Region "Commonly Used Properties"

        ''' <summary>
        ''' While this field is Nothing, every map lookup falls back to the English key through the
        ''' catch in DisplayTextFromEnglishText.
        ''' </summary>
        Private _Dataservice As IRepository

        ''' <summary>
        ''' The property has no setter and raises no PropertyChanged, so a binding keeps the
        ''' repository it first read.
        ''' </summary>
        Public ReadOnly Property Dataservice As IRepository
            Get
                Return _Dataservice
            End Get
        End Property

        Private _CapsLockCommand As ICommand

        ''' <summary>
        ''' Object.Equals compares the two commands by reference unless the command type overrides
        ''' Equals. Assigning the same instance again therefore raises no notification.
        ''' </summary>
        Public Property CapsLockCommand As ICommand
            Get
                Return _CapsLockCommand
            End Get
            Set
                If Object.Equals(_CapsLockCommand, Value) Then Return
                _CapsLockCommand = Value
                OnPropertyChanged(NameOf(CapsLockCommand))
            End Set
        End Property

        Private _XamarinButtonCommand As ICommand

        ''' <summary>
        ''' Follows the same compare-then-notify pattern as CapsLockCommand: a new instance notifies
        ''' bindings so the view switches to the new handler, while re-assigning the current one
        ''' does nothing.
        ''' </summary>
        Public Property XamarinButtonCommand As ICommand
            Get
                Return _XamarinButtonCommand
            End Get
            Set
                If Object.Equals(_XamarinButtonCommand, Value) Then Return
                _XamarinButtonCommand = Value
                OnPropertyChanged(NameOf(XamarinButtonCommand))
            End Set
        End Property

#End Region

#Region "Cloud API"

        ''' <summary>
        ''' The setter compares enum values numerically, so re-assigning the current member is a
        ''' no-op and raises no notification.
        ''' </summary>
        Private _LoyaltyCardMethod As Enums.eLoyaltyCardMethod

        Public Property LoyaltyCardMethod As Enums.eLoyaltyCardMethod
            Get
                Return _LoyaltyCardMethod
            End Get
            Set
                If _LoyaltyCardMethod = Value Then Return
                _LoyaltyCardMethod = Value
                OnPropertyChanged(NameOf(LoyaltyCardMethod))
            End Set
        End Property

        ''' <summary>
        ''' The Boolean settings in this region all notify only on a real True/False flip. Pushing a
        ''' whole settings snapshot onto the view model therefore raises events only for the flags
        ''' that changed.
        ''' </summary>
        Private _SynchronousSubmitEnabled As Boolean

        Public Property SynchronousSubmitEnabled As Boolean
            Get
                Return _SynchronousSubmitEnabled
            End Get
            Set
                If _SynchronousSubmitEnabled = Value Then Return
                _SynchronousSubmitEnabled = Value
                OnPropertyChanged(NameOf(SynchronousSubmitEnabled))
            End Set
        End Property

        Private _SmsEnabled As Boolean

        Public Property SmsEnabled As Boolean
            Get
                Return _SmsEnabled
            End Get
            Set
                If _SmsEnabled = Value Then Return
                _SmsEnabled = Value
                OnPropertyChanged(NameOf(SmsEnabled))
            End Set
        End Property

        ''' <summary>
        ''' Each flag is independent: setting one never touches another, so related settings must
        ''' each be assigned on their own.
        ''' </summary>
        Private _AutoSettleFractionalBalance As Boolean

        Public Property AutoSettleFractionalBalance As Boolean
            Get
                Return _AutoSettleFractionalBalance
            End Get
            Set
                If _AutoSettleFractionalBalance = Value Then Return
                _AutoSettleFractionalBalance = Value
                OnPropertyChanged(NameOf(AutoSettleFractionalBalance))
            End Set
        End Property

        Private _AutoSettleOrdersWithNoTransactions As Boolean

        Public Property AutoSettleOrdersWithNoTransactions As Boolean
            Get
                Return _AutoSettleOrdersWithNoTransactions
            End Get
            Set
                If _AutoSettleOrdersWithNoTransactions = Value Then Return
                _AutoSettleOrdersWithNoTransactions = Value
                OnPropertyChanged(NameOf(AutoSettleOrdersWithNoTransactions))
            End Set
        End Property

        Private _DatacapSwipeVisible As Boolean

        Public Property DatacapSwipeVisible As Boolean
            Get
                Return _DatacapSwipeVisible
            End Get
            Set
                If _DatacapSwipeVisible = Value Then Return
                _DatacapSwipeVisible = Value
                OnPropertyChanged(NameOf(DatacapSwipeVisible))
            End Set
        End Property

        Private _MenuItemCountersEnabled As Boolean

        Public Property MenuItemCountersEnabled As Boolean
            Get
                Return _MenuItemCountersEnabled
            End Get
            Set
                If _MenuItemCountersEnabled = Value Then Return
                _MenuItemCountersEnabled = Value
                OnPropertyChanged(NameOf(MenuItemCountersEnabled))
            End Set
        End Property

        Private _RewardsEnabled As Boolean

        Public Property RewardsEnabled As Boolean
            Get
                Return _RewardsEnabled
            End Get
            Set
                If _RewardsEnabled = Value Then Return
                _RewardsEnabled = Value
                OnPropertyChanged(NameOf(RewardsEnabled))
            End Set
        End Property

        Private _ThemeVisible As Boolean

        Public Property ThemeVisible As Boolean
            Get
                Return _ThemeVisible
            End Get
            Set
                If _ThemeVisible = Value Then Return
                _ThemeVisible = Value
                OnPropertyChanged(NameOf(ThemeVisible))
            End Set
        End Property

        Private _VatTax As Boolean

        Public Property VatTax As Boolean
            Get
                Return _VatTax
            End Get
            Set
                If _VatTax = Value Then Return
                _VatTax = Value
                OnPropertyChanged(NameOf(VatTax))
            End Set
        End Property

        Private _XamarinIsPhone As Boolean

        Public Property XamarinIsPhone As Boolean
            Get
                Return _XamarinIsPhone
            End Get
            Set
                If _XamarinIsPhone = Value Then Return
                _XamarinIsPhone = Value
                OnPropertyChanged(NameOf(XamarinIsPhone))
            End Set
        End Property

        Private _XamarinSettleCreditButtonVisible As Boolean

        Public Property XamarinSettleCreditButtonVisible As Boolean
            Get
                Return _XamarinSettleCreditButtonVisible
            End Get
            Set
                If _XamarinSettleCreditButtonVisible = Value Then Return
                _XamarinSettleCreditButtonVisible = Value
                OnPropertyChanged(NameOf(XamarinSettleCreditButtonVisible))
            End Set
        End Property

        ''' <summary>
        ''' Double settings compare with =, which has edge cases. NaN never equals itself, so
        ''' assigning NaN notifies every time, while 0.0 and -0.0 count as equal and raise nothing.
        ''' </summary>
        Private _ButtonCornerRadius As Double

        Public Property ButtonCornerRadius As Double
            Get
                Return _ButtonCornerRadius
            End Get
            Set
                If _ButtonCornerRadius = Value Then Return
                _ButtonCornerRadius = Value
                OnPropertyChanged(NameOf(ButtonCornerRadius))
            End Set
        End Property

        ''' <summary>
        ''' The same Double comparison rules as for ButtonCornerRadius apply here, including the NaN
        ''' case.
        ''' </summary>
        Private _LoyaltyCardAmountBonus As Double

        Public Property LoyaltyCardAmountBonus As Double
            Get
                Return _LoyaltyCardAmountBonus
            End Get
            Set
                If _LoyaltyCardAmountBonus = Value Then Return
                _LoyaltyCardAmountBonus = Value
                OnPropertyChanged(NameOf(LoyaltyCardAmountBonus))
            End Set
        End Property

        ''' <summary>
        ''' The string settings below compare ordinally, like the key labels. Nothing compared with
        ''' Nothing counts as equal, so clearing a value that is already cleared raises no
        ''' notification.
        ''' </summary>
        Private _CurrentDateTime As String

        ''' <summary>
        ''' The value is stored as already formatted text: the setter neither parses nor formats it,
        ''' so the view shows exactly the string the caller supplied.
        ''' </summary>
        Public Property CurrentDateTime As String
            Get
                Return _CurrentDateTime
            End Get
            Set
                If String.Equals(_CurrentDateTime, Value, StringComparison.Ordinal) Then Return
                _CurrentDateTime = Value
                OnPropertyChanged(NameOf(CurrentDateTime))
            End Set
        End Property

        Private _ActiveElementName As String

        ''' <summary>
        ''' The ordinal comparison means two names that differ only in case count as different
        ''' elements, and switching between them notifies.
        ''' </summary>
        Public Property ActiveElementName As String
            Get
                Return _ActiveElementName
            End Get
            Set
                If String.Equals(_ActiveElementName, Value, StringComparison.Ordinal) Then Return
                _ActiveElementName = Value
                OnPropertyChanged(NameOf(ActiveElementName))
            End Set
        End Property

        Private _AppVersion As String

        ''' <summary>
        ''' The value is plain display text, and the setter checks nothing beyond ordinal equality
        ''' before storing it and notifying.
        ''' </summary>
        Public Property AppVersion As String
            Get
                Return _AppVersion
            End Get
            Set
                If String.Equals(_AppVersion, Value, StringComparison.Ordinal) Then Return
                _AppVersion = Value
                OnPropertyChanged(NameOf(AppVersion))
            End Set
        End Property

#End Region

    End Class
End Namespace
