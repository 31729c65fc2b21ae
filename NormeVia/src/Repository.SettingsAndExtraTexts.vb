' Holds part of the repository's bindable state: a debug flag, the business name, integration
' settings and api objects, a permission override flag, and many translated caption strings. Every
' setter compares the new value with its backing field and returns early when they match.
' Otherwise it stores the value and calls OnPropertyChanged with the property's own name, so bound
' views refresh only on real changes. Strings are compared ordinally, Booleans with =, and objects
' with Object.Equals. Alongside them sit helpers that print a report on receipt printer 1, build
' the data-service base address from stored preferences, fall back to a default colour name, and
' set the current user's clock-in flag before broadcasting a refresh message.
Imports HttpClientAPI
Imports PosExtensions
Imports System.ComponentModel
Imports Xamarin.Essentials

Partial Public Class Repository
    Implements INotifyPropertyChanged
    Implements IRepository

#Region "Properties"

#Region "Managers/API/Http"

    ''' <summary>
    ''' Implements the interface member directly, so code holding IRepository reads and writes the
    ''' same _DebugLogEnabled field as code holding Repository.
    ''' </summary>
    Public Property DebugLogEnabled As Boolean Implements IRepository.DebugLogEnabled
        Get
            Return _DebugLogEnabled
        End Get
        Set(value As Boolean)
            ' The early return stops a notification when the value is set to what it already
            ' holds, which avoids needless rebinding.
            If _DebugLogEnabled = value Then
                Return
            End If
            _DebugLogEnabled = value
            ' Called only after the field is written, so a handler that reads DebugLogEnabled
            ' during the notification already sees the new value; every setter in this class keeps
            ' the same order.
            OnPropertyChanged(NameOf(DebugLogEnabled))
        End Set
    End Property

    Public Property BusinessName As String Implements IRepository.BusinessName
        Get
            Return _BusinessName
        End Get
        Set(value As String)
            ' Ordinal comparison is case-sensitive, so a name that differs only in letter case
            ' still counts as a change. Nothing and "" are not equal here, so switching
            ' between them raises a notification.
            If String.Equals(_BusinessName, value, StringComparison.Ordinal) Then
                Return
            End If
            _BusinessName = value
            ' NameOf yields the property name as a compile-time constant, so renaming the property
            ' also renames what listeners receive, with no string to keep in step.
            OnPropertyChanged(NameOf(BusinessName))
        End Set
    End Property

    Public Property SevenShiftsSettings As PosExtensions.SevenShifts.SevenShiftsSettingsInfo Implements IRepository.SevenShiftsSettings
        Get
            Return _SevenShiftsSettings
        End Get
        Set(value As PosExtensions.SevenShifts.SevenShiftsSettingsInfo)
            ' Object.Equals is true for the same instance. Changing fields inside the current
            ' settings object and assigning it back therefore raises no change notification;
            ' assign a new instance to notify.
            If Object.Equals(_SevenShiftsSettings, value) Then
                Return
            End If
            ' Object.Equals calls the type's own Equals when both values are set, so if
            ' SevenShiftsSettingsInfo overrides it, a new instance that compares equal is dropped
            ' here and the old instance stays stored.
            _SevenShiftsSettings = value
            OnPropertyChanged(NameOf(SevenShiftsSettings))
        End Set
    End Property

    ''' <summary>
    ''' Unlike the settings property above, this one implements no IRepository member, so code that
    ''' holds only the interface cannot read or replace the api object.
    ''' </summary>
    Public Property SevenShiftsApi As PosExtensions.SevenShifts.SevenShiftsApi
        Get
            Return _SevenShiftsApi
        End Get
        Set(value As PosExtensions.SevenShifts.SevenShiftsApi)
            ' Same rule as the settings: reassigning the same api instance does not notify
            ' listeners.
            If Object.Equals(_SevenShiftsApi, value) Then
                Return
            End If
            _SevenShiftsApi = value
            OnPropertyChanged(NameOf(SevenShiftsApi))
        End Set
    End Property

    ''' <summary>
    ''' Object.Equals treats two Nothing values as equal, so clearing settings that are already
    ''' Nothing raises no notification.
    ''' </summary>
    Public Property UberEatsSettings As PosExtensions.UberEats.Models.UberEatsSettingsInfo Implements IRepository.UberEatsSettings
        Get
            Return _UberEatsSettings
        End Get
        Set(value As PosExtensions.UberEats.Models.UberEatsSettingsInfo)
            ' Same rule: only a different, non-equal settings instance raises a change.
            If Object.Equals(_UberEatsSettings, value) Then
                Return
            End If
            _UberEatsSettings = value
            OnPropertyChanged(NameOf(UberEatsSettings))
        End Set
    End Property
#End Region

#Region "Workpads/PropHolders for Stuff!"

    ''' <summary>
    ''' A single Boolean shared by every reader of this repository; once set, it keeps that value
    ''' until some code assigns it again, and nothing here resets it.
    ''' </summary>
    Public Property PermissionOverrideValue As Boolean Implements IRepository.PermissionOverrideValue
        Get
            Return _PermissionOverrideValue
        End Get
        Set(value As Boolean)
            ' Notifies only on an actual flip of the value; setting the same value twice
            ' raises one change at most.
            If _PermissionOverrideValue = value Then
                Return
            End If
            _PermissionOverrideValue = value
            OnPropertyChanged(NameOf(PermissionOverrideValue))
        End Set
    End Property

#End Region

#End Region

#Region "Events"
    ''' <summary>
    ''' Declared Private, so it is reachable only through the INotifyPropertyChanged interface,
    ''' which is how binding code subscribes.
    ''' </summary>
    Private Event INotifyPropertyChanged_PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
#End Region

#Region "Methods"
    ''' <summary>
    ''' Prints the formatted report as it is on receipt printer 1. Returns True when no exception
    ''' occurs. False follows only an exception, which is logged first.
    ''' </summary>
    Public Function PrintReport(report As String) As Boolean Implements IRepository.PrintReport
        ' A new print job object is made for each call, and the printer name is looked up each
        ' time through printer index 1, so a changed printer setting takes effect on the next
        ' report. The remaining literal arguments are the same for every call, and callers cannot
        ' choose them.
        Try
            Call New PosExtensions._printJob().SendPrintJob(PosExtensions.ReceiptPrinter.GetReceiptPrinterName(1), report, "report", False, 1, False)
            ' True means only that SendPrintJob returned without throwing; nothing here checks
            ' that the printer produced output.
            Return True
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Exceptions from the printer-name lookup and from sending both end here, so a caller
            ' sees the same False for either.
            Return False
        End Try
    End Function

    Private Function GetBaseAddressXamarin() As String
        ' Any exception from reading or writing preferences skips the rest of the method and lands
        ' in the loopback fallback below.
        Try
            ' With a debugger attached, this fixed address is returned and the stored ip and
            ' port preferences are never read or written.
            If Debugger.IsAttached Then
                Return "http://192.168.1.2:765/api/"
            End If
            ' The empty-string default makes a missing key come back as empty text, which the next
            ' check treats the same as a stored empty value.
            Dim ip As String = Preferences.Get("DataServiceIp", "")
            ' IsNullOrEmpty treats a missing key and an empty stored value the same way. A
            ' whitespace-only value is not empty, so it passes through into the address
            ' unchanged.
            If String.IsNullOrEmpty(ip) Then
                ' The placeholder is saved and used in the address as it stands; nothing here
                ' checks that it is a reachable host.
                ip = "192.168.1.x"
                ' The default is written back, so later reads and any settings screen see a
                ' stored value instead of an empty one.
                Preferences.Set("DataServiceIp", ip)
            End If
            Dim port As String = Preferences.Get("DataServicePort", "")
            ' The port is kept and joined as text and is never parsed as a number, so any
            ' non-empty stored value is used as it stands.
            If String.IsNullOrEmpty(port) Then
                port = "765"
                ' Written back the same way as the ip, so both defaults are stored after the first
                ' call with empty preferences.
                Preferences.Set("DataServicePort", port)
            End If
            ' Plain concatenation with no validation: whatever text is stored for ip or port,
            ' including stray spaces, appears in the address verbatim.
            Return "http://" & ip & ":" & port & "/api/"
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' Returned only when an exception occurred; the caller gets an ordinary address string
            ' and cannot tell this fallback from a configured one.
            Return "http://127.0.0.1:765/api/"
        End Try
    End Function

    ''' <summary>
    ''' Returns the given colour name when it is accepted as a colour, otherwise
    ''' "DarkSlateGray".
    ''' </summary>
    Private Function ColorCheck(color As String) As String
        Try
            ' Whatever IsColorNotAsync rejects is replaced by "DarkSlateGray"; for example, if it
            ' returns False for a misspelled name, "DarkSlateGray" is returned, and an accepted
            ' name comes back unchanged.
            Return If(Utilities.MiscUtilities.IsColorNotAsync(color), color, "DarkSlateGray")
        Catch ex As Exception
            ' If the check itself throws, the original input is returned unchanged rather than
            ' the fallback colour.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return color
        End Try
    End Function

    ''' <summary>
    ''' Marks the signed-in user as clocked in or out and tells listeners to refresh their view
    ''' of that user.
    ''' </summary>
    Private Sub UserClockedInOut(isClockedIn As Boolean)
        ' If CurrentUser is Nothing, the assignment throws, the error is logged, and no refresh
        ' message is sent, so listeners are not told about a change that never happened.
        Try
            ' The flag is set before the message is sent, so receivers that read CurrentUser
            ' while handling the message see the new state.
            CurrentUser.IsClockedIn = isClockedIn
            ' The message goes through the shared default weak-reference messenger. Recipients
            ' are held weakly and only receive it while they are still alive and registered.
            CommunityToolkit.Mvvm.Messaging.IMessengerExtensions.Send(CommunityToolkit.Mvvm.Messaging.WeakReferenceMessenger.Default, New LormeTia.RefreshCurrentUserMessage())
        Catch ex As Exception
            ' Errors from the messenger send are logged here too; the clock-in flag has already
            ' been set by then and is not rolled back.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "Translations"

    ''' <summary>
    ''' Each TT_ property below only holds a caption: it translates nothing, stores whatever string
    ''' is assigned, announces the change, and its getter returns the last assigned value.
    ''' </summary>
    Public Property TT_CARDALREADYACTIVATEDUSEADDVALUE As String Implements IRepository.TT_CARDALREADYACTIVATEDUSEADDVALUE
        Get
            Return _TT_CARDALREADYACTIVATEDUSEADDVALUE
        End Get
        Set(value As String)
            ' Nothing and "" count as different here, so clearing a caption to either value
            ' from the other still notifies.
            If String.Equals(_TT_CARDALREADYACTIVATEDUSEADDVALUE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CARDALREADYACTIVATEDUSEADDVALUE = value
            OnPropertyChanged(NameOf(TT_CARDALREADYACTIVATEDUSEADDVALUE))
        End Set
    End Property

    ''' <summary>
    ''' Same ordinal rule as every caption here: a retranslation that differs only in letter case
    ''' still counts as a change and updates bound labels.
    ''' </summary>
    Public Property TT_PERMISSIONOVERRIDES As String Implements IRepository.TT_PERMISSIONOVERRIDES
        Get
            Return _TT_PERMISSIONOVERRIDES
        End Get
        Set(value As String)
            If String.Equals(_TT_PERMISSIONOVERRIDES, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PERMISSIONOVERRIDES = value
            OnPropertyChanged(NameOf(TT_PERMISSIONOVERRIDES))
        End Set
    End Property

    Public Property TT_PERMISSIONDENIED As String Implements IRepository.TT_PERMISSIONDENIED
        Get
            Return _TT_PERMISSIONDENIED
        End Get
        Set(value As String)
            If String.Equals(_TT_PERMISSIONDENIED, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PERMISSIONDENIED = value
            OnPropertyChanged(NameOf(TT_PERMISSIONDENIED))
        End Set
    End Property

    ''' <summary>
    ''' The long identifier appears in the property name, the Implements clause, the backing field
    ''' and the NameOf argument; a rename must keep all four matching or the interface mapping
    ''' breaks.
    ''' </summary>
    Public Property TT_ENTERYOURLOGINCREDENTIALSTOALLOWTHEUSERTOPERFORMTHISACTIONONETIME As String Implements IRepository.TT_ENTERYOURLOGINCREDENTIALSTOALLOWTHEUSERTOPERFORMTHISACTIONONETIME
        Get
            Return _TT_ENTERYOURLOGINCREDENTIALSTOALLOWTHEUSERTOPERFORMTHISACTIONONETIME
        End Get
        Set(value As String)
            If String.Equals(_TT_ENTERYOURLOGINCREDENTIALSTOALLOWTHEUSERTOPERFORMTHISACTIONONETIME, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_ENTERYOURLOGINCREDENTIALSTOALLOWTHEUSERTOPERFORMTHISACTIONONETIME = value
            OnPropertyChanged(NameOf(TT_ENTERYOURLOGINCREDENTIALSTOALLOWTHEUSERTOPERFORMTHISACTIONONETIME))
        End Set
    End Property

    ''' <summary>
    ''' Assigning the same text twice raises at most one notification, so reloading captions whose
    ''' translations did not change causes no view updates.
    ''' </summary>
    Public Property TT_THELOGGEDINUSERDOESNOTHAVEPERMISSIONTOPERFORMTHISACTION As String Implements IRepository.TT_THELOGGEDINUSERDOESNOTHAVEPERMISSIONTOPERFORMTHISACTION
        Get
            Return _TT_THELOGGEDINUSERDOESNOTHAVEPERMISSIONTOPERFORMTHISACTION
        End Get
        Set(value As String)
            If String.Equals(_TT_THELOGGEDINUSERDOESNOTHAVEPERMISSIONTOPERFORMTHISACTION, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_THELOGGEDINUSERDOESNOTHAVEPERMISSIONTOPERFORMTHISACTION = value
            OnPropertyChanged(NameOf(TT_THELOGGEDINUSERDOESNOTHAVEPERMISSIONTOPERFORMTHISACTION))
        End Set
    End Property

    Public Property TT_OVERRIDEREQUIRED As String Implements IRepository.TT_OVERRIDEREQUIRED
        Get
            Return _TT_OVERRIDEREQUIRED
        End Get
        Set(value As String)
            If String.Equals(_TT_OVERRIDEREQUIRED, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_OVERRIDEREQUIRED = value
            OnPropertyChanged(NameOf(TT_OVERRIDEREQUIRED))
        End Set
    End Property

    Public Property TT_INSTOCK As String Implements IRepository.TT_INSTOCK
        Get
            Return _TT_INSTOCK
        End Get
        Set(value As String)
            If String.Equals(_TT_INSTOCK, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_INSTOCK = value
            OnPropertyChanged(NameOf(TT_INSTOCK))
        End Set
    End Property

    ''' <summary>
    ''' Stored exactly as assigned, with no trimming and no replacement of Nothing, so a Nothing
    ''' caption reaches bound views as Nothing.
    ''' </summary>
    Public Property TT_NOTVALIDON As String Implements IRepository.TT_NOTVALIDON
        Get
            Return _TT_NOTVALIDON
        End Get
        Set(value As String)
            If String.Equals(_TT_NOTVALIDON, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_NOTVALIDON = value
            OnPropertyChanged(NameOf(TT_NOTVALIDON))
        End Set
    End Property

    Public Property TT_ADJUSTORDERPRICE As String Implements IRepository.TT_ADJUSTORDERPRICE
        Get
            Return _TT_ADJUSTORDERPRICE
        End Get
        Set(value As String)
            If String.Equals(_TT_ADJUSTORDERPRICE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_ADJUSTORDERPRICE = value
            OnPropertyChanged(NameOf(TT_ADJUSTORDERPRICE))
        End Set
    End Property

    Public Property TT_UPDATEORDERREADYTIME As String Implements IRepository.TT_UPDATEORDERREADYTIME
        Get
            Return _TT_UPDATEORDERREADYTIME
        End Get
        Set(value As String)
            If String.Equals(_TT_UPDATEORDERREADYTIME, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_UPDATEORDERREADYTIME = value
            OnPropertyChanged(NameOf(TT_UPDATEORDERREADYTIME))
        End Set
    End Property

    Public Property TT_DELIVERYPARTNERFEEDBACK As String Implements IRepository.TT_DELIVERYPARTNERFEEDBACK
        Get
            Return _TT_DELIVERYPARTNERFEEDBACK
        End Get
        Set(value As String)
            If String.Equals(_TT_DELIVERYPARTNERFEEDBACK, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_DELIVERYPARTNERFEEDBACK = value
            OnPropertyChanged(NameOf(TT_DELIVERYPARTNERFEEDBACK))
        End Set
    End Property

    Public Property TT_READYNOW As String Implements IRepository.TT_READYNOW
        Get
            Return _TT_READYNOW
        End Get
        Set(value As String)
            If String.Equals(_TT_READYNOW, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_READYNOW = value
            OnPropertyChanged(NameOf(TT_READYNOW))
        End Set
    End Property

    ''' <summary>
    ''' Kept separate from the reject caption below, so the two prompts can carry different text;
    ''' each notifies only under its own name.
    ''' </summary>
    Public Property TT_SELECTTHEREASONTOCANCELTHEORDER As String Implements IRepository.TT_SELECTTHEREASONTOCANCELTHEORDER
        Get
            Return _TT_SELECTTHEREASONTOCANCELTHEORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEREASONTOCANCELTHEORDER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_SELECTTHEREASONTOCANCELTHEORDER = value
            OnPropertyChanged(NameOf(TT_SELECTTHEREASONTOCANCELTHEORDER))
        End Set
    End Property

    Public Property TT_SELECTTHEREASONTOREJECTTHEORDER As String Implements IRepository.TT_SELECTTHEREASONTOREJECTTHEORDER
        Get
            Return _TT_SELECTTHEREASONTOREJECTTHEORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEREASONTOREJECTTHEORDER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_SELECTTHEREASONTOREJECTTHEORDER = value
            OnPropertyChanged(NameOf(TT_SELECTTHEREASONTOREJECTTHEORDER))
        End Set
    End Property

    Public Property TT_MARKTHEORDERREADY As String Implements IRepository.TT_MARKTHEORDERREADY
        Get
            Return _TT_MARKTHEORDERREADY
        End Get
        Set(value As String)
            If String.Equals(_TT_MARKTHEORDERREADY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MARKTHEORDERREADY = value
            OnPropertyChanged(NameOf(TT_MARKTHEORDERREADY))
        End Set
    End Property

    Public Property TT_MARKTHEORDERREADYFORPICKUP As String Implements IRepository.TT_MARKTHEORDERREADYFORPICKUP
        Get
            Return _TT_MARKTHEORDERREADYFORPICKUP
        End Get
        Set(value As String)
            If String.Equals(_TT_MARKTHEORDERREADYFORPICKUP, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MARKTHEORDERREADYFORPICKUP = value
            OnPropertyChanged(NameOf(TT_MARKTHEORDERREADYFORPICKUP))
        End Set
    End Property

    Public Property TT_SELECTTHEORDERREADYTIME As String Implements IRepository.TT_SELECTTHEORDERREADYTIME
        Get
            Return _TT_SELECTTHEORDERREADYTIME
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEORDERREADYTIME, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_SELECTTHEORDERREADYTIME = value
            OnPropertyChanged(NameOf(TT_SELECTTHEORDERREADYTIME))
        End Set
    End Property

    ''' <summary>
    ''' The getter does no lookup of the current language; a language change shows up here only once
    ''' new text is assigned.
    ''' </summary>
    Public Property TT_FULFILLMENTISSUES As String Implements IRepository.TT_FULFILLMENTISSUES
        Get
            Return _TT_FULFILLMENTISSUES
        End Get
        Set(value As String)
            If String.Equals(_TT_FULFILLMENTISSUES, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_FULFILLMENTISSUES = value
            OnPropertyChanged(NameOf(TT_FULFILLMENTISSUES))
        End Set
    End Property

    Public Property TT_MANAGEORDER As String Implements IRepository.TT_MANAGEORDER
        Get
            Return _TT_MANAGEORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_MANAGEORDER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MANAGEORDER = value
            OnPropertyChanged(NameOf(TT_MANAGEORDER))
        End Set
    End Property

    Public Property TT_STARTBREAK As String Implements IRepository.TT_STARTBREAK
        Get
            Return _TT_STARTBREAK
        End Get
        Set(value As String)
            If String.Equals(_TT_STARTBREAK, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_STARTBREAK = value
            OnPropertyChanged(NameOf(TT_STARTBREAK))
        End Set
    End Property

    Public Property TT_ENDBREAK As String Implements IRepository.TT_ENDBREAK
        Get
            Return _TT_ENDBREAK
        End Get
        Set(value As String)
            If String.Equals(_TT_ENDBREAK, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_ENDBREAK = value
            OnPropertyChanged(NameOf(TT_ENDBREAK))
        End Set
    End Property

    ''' <summary>
    ''' Setting this caption never touches any other property, so each caption has to be assigned on
    ''' its own.
    ''' </summary>
    Public Property TT_DELIVERYAPPMOBILEDEVICECODE As String Implements IRepository.TT_DELIVERYAPPMOBILEDEVICECODE
        Get
            Return _TT_DELIVERYAPPMOBILEDEVICECODE
        End Get
        Set(value As String)
            If String.Equals(_TT_DELIVERYAPPMOBILEDEVICECODE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_DELIVERYAPPMOBILEDEVICECODE = value
            OnPropertyChanged(NameOf(TT_DELIVERYAPPMOBILEDEVICECODE))
        End Set
    End Property

    Public Property TT_NODELIVERYAPPMOBILEDEVICEASSIGNEDTO As String Implements IRepository.TT_NODELIVERYAPPMOBILEDEVICEASSIGNEDTO
        Get
            Return _TT_NODELIVERYAPPMOBILEDEVICEASSIGNEDTO
        End Get
        Set(value As String)
            If String.Equals(_TT_NODELIVERYAPPMOBILEDEVICEASSIGNEDTO, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_NODELIVERYAPPMOBILEDEVICEASSIGNEDTO = value
            OnPropertyChanged(NameOf(TT_NODELIVERYAPPMOBILEDEVICEASSIGNEDTO))
        End Set
    End Property

    Public Property TT_VERIFICATIONCODE As String Implements IRepository.TT_VERIFICATIONCODE
        Get
            Return _TT_VERIFICATIONCODE
        End Get
        Set(value As String)
            If String.Equals(_TT_VERIFICATIONCODE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_VERIFICATIONCODE = value
            OnPropertyChanged(NameOf(TT_VERIFICATIONCODE))
        End Set
    End Property

    Public Property TT_SELECTTHEDRIVERANDENTERTHEVERIFICATIONCODE As String Implements IRepository.TT_SELECTTHEDRIVERANDENTERTHEVERIFICATIONCODE
        Get
            Return _TT_SELECTTHEDRIVERANDENTERTHEVERIFICATIONCODE
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEDRIVERANDENTERTHEVERIFICATIONCODE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_SELECTTHEDRIVERANDENTERTHEVERIFICATIONCODE = value
            OnPropertyChanged(NameOf(TT_SELECTTHEDRIVERANDENTERTHEVERIFICATIONCODE))
        End Set
    End Property

    Public Property TT_NEWDEVICEREGISTRATION As String Implements IRepository.TT_NEWDEVICEREGISTRATION
        Get
            Return _TT_NEWDEVICEREGISTRATION
        End Get
        Set(value As String)
            If String.Equals(_TT_NEWDEVICEREGISTRATION, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_NEWDEVICEREGISTRATION = value
            OnPropertyChanged(NameOf(TT_NEWDEVICEREGISTRATION))
        End Set
    End Property

    ''' <summary>
    ''' Last caption in the block. A new caption should copy this shape, with its own backing field,
    ''' an ordinal comparison and a NameOf notification, to keep the same change rules as the rest.
    ''' </summary>
    Public Property TT_ACCOUNT As String Implements IRepository.TT_ACCOUNT
        Get
            Return _TT_ACCOUNT
        End Get
        Set(value As String)
            If String.Equals(_TT_ACCOUNT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_ACCOUNT = value
            OnPropertyChanged(NameOf(TT_ACCOUNT))
        End Set
    End Property

#End Region

End Class
