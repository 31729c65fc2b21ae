' Holds a run of localized text strings as properties on the partial Repository class, each
' exposed through IRepository and each built the same way. A getter hands back the stored string
' as is. A setter compares the incoming value with the stored one by ordinal comparison and
' returns at once if they match; otherwise it stores the new string and then calls
' NotifyPropertyChanged with the key of the same name from DalneTra.PropertyKeys. Each property
' keeps its state in one backing field, shared by its getter and setter and touched by nothing
' else here. Every setter stores before it notifies, so a listener that reads the property during
' notification already sees the new text.
Imports PosExtensions
Imports LormeTia
Imports Syncfusion.SfPopupLayout.XForms
Imports Xamarin.Essentials
Imports CommunityToolkit.Mvvm.Input
Imports Microsoft.AppCenter.Analytics
Imports NormeVia.HelperClasses
Imports HttpClientAPI

Partial Public Class Repository

#Region "Localized Text"

    ''' <summary>
    ''' Setting the same text twice in a row does nothing the second time: the call hits the ordinal
    ''' match in the guard and returns before the field or any listener is touched.
    ''' </summary>
    Public Property TT_REFUNDCONFIRMATIONMESSAGE As String Implements IRepository.TT_REFUNDCONFIRMATIONMESSAGE
        Get
            Return _TT_REFUNDCONFIRMATIONMESSAGE
        End Get
        Set(value As String)
            ' Ordinal comparison is case-sensitive, so replacing "Refund" with "refund" counts as
            ' a change, because 'R' (code 82) and 'r' (code 114) differ, and listeners are told.
            If String.Equals(_TT_REFUNDCONFIRMATIONMESSAGE, value, StringComparison.Ordinal) Then Return
            _TT_REFUNDCONFIRMATIONMESSAGE = value
            ' The notification comes after the assignment on the line above, so a handler that
            ' reads TT_REFUNDCONFIRMATIONMESSAGE back gets the new string, not the old one.
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REFUNDCONFIRMATIONMESSAGE)
        End Set
    End Property

    ''' <summary>
    ''' The getter does no lookup or fallback; it returns exactly the last string the setter
    ''' accepted, including an empty string if one was stored.
    ''' </summary>
    Public Property TT_REFUNDS As String Implements IRepository.TT_REFUNDS
        Get
            Return _TT_REFUNDS
        End Get
        Set(value As String)
            ' String.Equals treats two Nothing values as equal, so assigning Nothing to a property
            ' that already holds Nothing raises no notification.
            If String.Equals(_TT_REFUNDS, value, StringComparison.Ordinal) Then Return
            _TT_REFUNDS = value
            ' The key here must stay paired with this property; a copied setter that kept an old
            ' key would announce a change to the wrong property.
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REFUNDS)
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing over an empty string, or the reverse, does notify, because String.Equals
    ''' sees Nothing and "" as different values.
    ''' </summary>
    Public Property TT_REGION As String Implements IRepository.TT_REGION
        Get
            Return _TT_REGION
        End Get
        Set(value As String)
            ' Trailing spaces count under ordinal comparison, so "Region " and "Region" differ and
            ' the setter stores and announces the padded text.
            If String.Equals(_TT_REGION, value, StringComparison.Ordinal) Then Return
            _TT_REGION = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REGION)
        End Set
    End Property

    ''' <summary>
    ''' Callers that reach this through IRepository go through the same setter, so the guard and the
    ''' notification apply whichever reference type they hold.
    ''' </summary>
    Public Property TT_REGISTEREDDEVICES As String Implements IRepository.TT_REGISTEREDDEVICES
        Get
            Return _TT_REGISTEREDDEVICES
        End Get
        Set(value As String)
            ' Ordinal comparison ignores the device's current culture, so the same pair of strings
            ' gives the same match result under every locale setting.
            If String.Equals(_TT_REGISTEREDDEVICES, value, StringComparison.Ordinal) Then Return
            _TT_REGISTEREDDEVICES = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REGISTEREDDEVICES)
        End Set
    End Property

    ''' <summary>
    ''' No validation is done on the incoming text: empty, whitespace-only and very long strings are
    ''' all stored and announced if they differ from the current one.
    ''' </summary>
    Public Property TT_REGULARMENU As String Implements IRepository.TT_REGULARMENU
        Get
            Return _TT_REGULARMENU
        End Get
        Set(value As String)
            ' The early Return stops a listener that writes the same value back from setting off
            ' another notification, which would otherwise repeat for as long as it keeps writing.
            If String.Equals(_TT_REGULARMENU, value, StringComparison.Ordinal) Then Return
            _TT_REGULARMENU = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REGULARMENU)
        End Set
    End Property

    ''' <summary>
    ''' The text is held as a string and never parsed, so "9.50" and "9.5" are different values here
    ''' and switching between them notifies.
    ''' </summary>
    Public Property TT_REGULARPRICE As String Implements IRepository.TT_REGULARPRICE
        Get
            Return _TT_REGULARPRICE
        End Get
        Set(value As String)
            ' Comparison is by exact code units: a precomposed "é" (U+00E9) and "e" followed by a
            ' combining accent (U+0065 U+0301) look alike but differ, so the setter notifies.
            If String.Equals(_TT_REGULARPRICE, value, StringComparison.Ordinal) Then Return
            _TT_REGULARPRICE = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REGULARPRICE)
        End Set
    End Property

    ''' <summary>
    ''' Swapping to new text and then back to the original fires two notifications, one per real
    ''' change; the guard only suppresses repeats of the current value.
    ''' </summary>
    Public Property TT_REMAINING As String Implements IRepository.TT_REMAINING
        Get
            Return _TT_REMAINING
        End Get
        Set(value As String)
            ' When the guard passes, the field takes the caller's string; .NET strings are
            ' immutable, so later code holding that string cannot alter the stored text.
            If String.Equals(_TT_REMAINING, value, StringComparison.Ordinal) Then Return
            _TT_REMAINING = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REMAINING)
        End Set
    End Property

    ''' <summary>
    ''' The property keeps no history; only the latest accepted string is retained, and the previous
    ''' one is dropped on assignment.
    ''' </summary>
    Public Property TT_REMAININGAMOUNT As String Implements IRepository.TT_REMAININGAMOUNT
        Get
            Return _TT_REMAININGAMOUNT
        End Get
        Set(value As String)
            ' A difference in length is enough: "Amount" (6 characters) against "Amounts" (7)
            ' fails ordinal equality, and the new text is stored.
            If String.Equals(_TT_REMAININGAMOUNT, value, StringComparison.Ordinal) Then Return
            _TT_REMAININGAMOUNT = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REMAININGAMOUNT)
        End Set
    End Property

    ''' <summary>
    ''' Reads have no side effects, so a binding may call this getter as often as it likes without
    ''' causing notifications.
    ''' </summary>
    Public Property TT_REMAININGBALANCE As String Implements IRepository.TT_REMAININGBALANCE
        Get
            Return _TT_REMAININGBALANCE
        End Get
        Set(value As String)
            ' Because the comparison returns on a match, reapplying an unchanged set of texts
            ' costs one string comparison per property and raises no events.
            If String.Equals(_TT_REMAININGBALANCE, value, StringComparison.Ordinal) Then Return
            _TT_REMAININGBALANCE = value
            ' This call is reached only after a real change has been written, so every
            ' notification for this key matches a new value in the field.
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REMAININGBALANCE)
        End Set
    End Property

    ''' <summary>
    ''' Case variants are separate values: "Remove" followed by "REMOVE" is stored and announced,
    ''' since ordinal comparison does not fold case.
    ''' </summary>
    Public Property TT_REMOVEFROMLIST As String Implements IRepository.TT_REMOVEFROMLIST
        Get
            Return _TT_REMOVEFROMLIST
        End Get
        Set(value As String)
            ' The order of the two arguments makes no difference, since ordinal String.Equals
            ' gives the same answer either way round.
            If String.Equals(_TT_REMOVEFROMLIST, value, StringComparison.Ordinal) Then Return
            _TT_REMOVEFROMLIST = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REMOVEFROMLIST)
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the field directly, with no trimming or reformatting, so callers see
    ''' exactly what was assigned.
    ''' </summary>
    Public Property TT_REMOVEITEM As String Implements IRepository.TT_REMOVEITEM
        Get
            Return _TT_REMOVEITEM
        End Get
        Set(value As String)
            If String.Equals(_TT_REMOVEITEM, value, StringComparison.Ordinal) Then Return
            _TT_REMOVEITEM = value
            ' Listeners are told after the field holds the new text; moving this call above the
            ' assignment would let handlers read stale text.
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REMOVEITEM)
        End Set
    End Property

    ''' <summary>
    ''' Setting Nothing after a real string is a change under String.Equals, so the field becomes
    ''' Nothing and listeners are told.
    ''' </summary>
    Public Property TT_REORDER As String Implements IRepository.TT_REORDER
        Get
            Return _TT_REORDER
        End Get
        Set(value As String)
            ' The German "ß" and "ss" compare unequal under ordinal rules, so switching between
            ' those spellings always counts as a change.
            If String.Equals(_TT_REORDER, value, StringComparison.Ordinal) Then Return
            _TT_REORDER = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REORDER)
        End Set
    End Property

    ''' <summary>
    ''' Each property here has its own field and key, so changing this one raises no notification
    ''' for a neighbour such as TT_REORDER or TT_REPRINTPREP.
    ''' </summary>
    Public Property TT_REPORTS As String Implements IRepository.TT_REPORTS
        Get
            Return _TT_REPORTS
        End Get
        Set(value As String)
            ' Passing back the very string just read matches itself and returns early, so writing
            ' back an unchanged value has no effect.
            If String.Equals(_TT_REPORTS, value, StringComparison.Ordinal) Then Return
            _TT_REPORTS = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REPORTS)
        End Set
    End Property

    ''' <summary>
    ''' Any code holding the Repository or an IRepository reference can replace this text; the
    ''' setter applies no checks beyond the equality guard.
    ''' </summary>
    Public Property TT_REPRINTPREP As String Implements IRepository.TT_REPRINTPREP
        Get
            Return _TT_REPRINTPREP
        End Get
        Set(value As String)
            If String.Equals(_TT_REPRINTPREP, value, StringComparison.Ordinal) Then Return
            _TT_REPRINTPREP = value
            ' The key comes from DalneTra.PropertyKeys rather than a string literal, so a rename
            ' must keep the key and the property in step.
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REPRINTPREP)
        End Set
    End Property

    ''' <summary>
    ''' Whitespace-only text such as a single space is distinct from both "" and Nothing, and the
    ''' setter treats any switch among the three as a change.
    ''' </summary>
    Public Property TT_REQUIRED As String Implements IRepository.TT_REQUIRED
        Get
            Return _TT_REQUIRED
        End Get
        Set(value As String)
            If String.Equals(_TT_REQUIRED, value, StringComparison.Ordinal) Then Return
            _TT_REQUIRED = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REQUIRED)
        End Set
    End Property

    ''' <summary>
    ''' Nothing here formats or parses a date; the property holds only a string and compares it as
    ''' one.
    ''' </summary>
    Public Property TT_RESERVATIONDATE As String Implements IRepository.TT_RESERVATIONDATE
        Get
            Return _TT_RESERVATIONDATE
        End Get
        Set(value As String)
            ' Ordinal equality sees invisible characters too, so "Date" and "Date" followed by a
            ' zero-width space (U+200B) differ and a notification is sent.
            If String.Equals(_TT_RESERVATIONDATE, value, StringComparison.Ordinal) Then Return
            _TT_RESERVATIONDATE = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RESERVATIONDATE)
        End Set
    End Property

    ''' <summary>
    ''' A read returns whatever the setter last stored, or the field's starting value if nothing has
    ''' been assigned yet.
    ''' </summary>
    Public Property TT_RESERVATIONID As String Implements IRepository.TT_RESERVATIONID
        Get
            Return _TT_RESERVATIONID
        End Get
        Set(value As String)
            If String.Equals(_TT_RESERVATIONID, value, StringComparison.Ordinal) Then Return
            _TT_RESERVATIONID = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RESERVATIONID)
        End Set
    End Property

    Public Property TT_RESERVATIONS As String Implements IRepository.TT_RESERVATIONS
        Get
            Return _TT_RESERVATIONS
        End Get
        Set(value As String)
            If String.Equals(_TT_RESERVATIONS, value, StringComparison.Ordinal) Then Return
            _TT_RESERVATIONS = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RESERVATIONS)
        End Set
    End Property

    ''' <summary>
    ''' TT_RESERVATIONSENDDATE and TT_RESERVATIONSSTARTDATE below have separate fields and keys, so
    ''' updating one leaves the other unchanged and silent.
    ''' </summary>
    Public Property TT_RESERVATIONSENDDATE As String Implements IRepository.TT_RESERVATIONSENDDATE
        Get
            Return _TT_RESERVATIONSENDDATE
        End Get
        Set(value As String)
            If String.Equals(_TT_RESERVATIONSENDDATE, value, StringComparison.Ordinal) Then Return
            _TT_RESERVATIONSENDDATE = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RESERVATIONSENDDATE)
        End Set
    End Property

    Public Property TT_RESERVATIONSSTARTDATE As String Implements IRepository.TT_RESERVATIONSSTARTDATE
        Get
            Return _TT_RESERVATIONSSTARTDATE
        End Get
        Set(value As String)
            If String.Equals(_TT_RESERVATIONSSTARTDATE, value, StringComparison.Ordinal) Then Return
            _TT_RESERVATIONSSTARTDATE = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RESERVATIONSSTARTDATE)
        End Set
    End Property

    ''' <summary>
    ''' TT_RESETCASHDRAWER and TT_RESETDRAWER each hold their own text; assigning the same string to
    ''' both raises one notification per property.
    ''' </summary>
    Public Property TT_RESETCASHDRAWER As String Implements IRepository.TT_RESETCASHDRAWER
        Get
            Return _TT_RESETCASHDRAWER
        End Get
        Set(value As String)
            If String.Equals(_TT_RESETCASHDRAWER, value, StringComparison.Ordinal) Then Return
            _TT_RESETCASHDRAWER = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RESETCASHDRAWER)
        End Set
    End Property

    Public Property TT_RESETDRAWER As String Implements IRepository.TT_RESETDRAWER
        Get
            Return _TT_RESETDRAWER
        End Get
        Set(value As String)
            If String.Equals(_TT_RESETDRAWER, value, StringComparison.Ordinal) Then Return
            _TT_RESETDRAWER = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RESETDRAWER)
        End Set
    End Property

    Public Property TT_RESETREQUIRED As String Implements IRepository.TT_RESETREQUIRED
        Get
            Return _TT_RESETREQUIRED
        End Get
        Set(value As String)
            ' A culture-aware comparison could judge some different strings equal and skip a
            ' notification; ordinal comparison does not, so every code-unit difference is
            ' announced.
            If String.Equals(_TT_RESETREQUIRED, value, StringComparison.Ordinal) Then Return
            _TT_RESETREQUIRED = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RESETREQUIRED)
        End Set
    End Property

    Public Property TT_RESETTODEFAULTCOLORS As String Implements IRepository.TT_RESETTODEFAULTCOLORS
        Get
            Return _TT_RESETTODEFAULTCOLORS
        End Get
        Set(value As String)
            If String.Equals(_TT_RESETTODEFAULTCOLORS, value, StringComparison.Ordinal) Then Return
            _TT_RESETTODEFAULTCOLORS = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RESETTODEFAULTCOLORS)
        End Set
    End Property

    ''' <summary>
    ''' Mixed case in the incoming text is kept as given; nothing changes the case before the string
    ''' is stored.
    ''' </summary>
    Public Property TT_RETAIL As String Implements IRepository.TT_RETAIL
        Get
            Return _TT_RETAIL
        End Get
        Set(value As String)
            If String.Equals(_TT_RETAIL, value, StringComparison.Ordinal) Then Return
            _TT_RETAIL = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RETAIL)
        End Set
    End Property

    Public Property TT_RETAILINVENTORYVERIFICATION As String Implements IRepository.TT_RETAILINVENTORYVERIFICATION
        Get
            Return _TT_RETAILINVENTORYVERIFICATION
        End Get
        Set(value As String)
            If String.Equals(_TT_RETAILINVENTORYVERIFICATION, value, StringComparison.Ordinal) Then Return
            _TT_RETAILINVENTORYVERIFICATION = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RETAILINVENTORYVERIFICATION)
        End Set
    End Property

    ''' <summary>
    ''' TT_RETAIL, TT_RETAILINVENTORYVERIFICATION and TT_RETAILITEMS share a prefix but not a field
    ''' or key, so each changes and notifies on its own.
    ''' </summary>
    Public Property TT_RETAILITEMS As String Implements IRepository.TT_RETAILITEMS
        Get
            Return _TT_RETAILITEMS
        End Get
        Set(value As String)
            If String.Equals(_TT_RETAILITEMS, value, StringComparison.Ordinal) Then Return
            _TT_RETAILITEMS = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RETAILITEMS)
        End Set
    End Property

    Public Property TT_RETRIEVINGFOLIOS As String Implements IRepository.TT_RETRIEVINGFOLIOS
        Get
            Return _TT_RETRIEVINGFOLIOS
        End Get
        Set(value As String)
            If String.Equals(_TT_RETRIEVINGFOLIOS, value, StringComparison.Ordinal) Then Return
            _TT_RETRIEVINGFOLIOS = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RETRIEVINGFOLIOS)
        End Set
    End Property

    ''' <summary>
    ''' TT_RETURNTOINVENTORY and TT_RETURNTOINVENTORYMESSAGE are independent: changing one never
    ''' notifies for the other.
    ''' </summary>
    Public Property TT_RETURNTOINVENTORY As String Implements IRepository.TT_RETURNTOINVENTORY
        Get
            Return _TT_RETURNTOINVENTORY
        End Get
        Set(value As String)
            If String.Equals(_TT_RETURNTOINVENTORY, value, StringComparison.Ordinal) Then Return
            _TT_RETURNTOINVENTORY = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RETURNTOINVENTORY)
        End Set
    End Property

    Public Property TT_RETURNTOINVENTORYMESSAGE As String Implements IRepository.TT_RETURNTOINVENTORYMESSAGE
        Get
            Return _TT_RETURNTOINVENTORYMESSAGE
        End Get
        Set(value As String)
            If String.Equals(_TT_RETURNTOINVENTORYMESSAGE, value, StringComparison.Ordinal) Then Return
            _TT_RETURNTOINVENTORYMESSAGE = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RETURNTOINVENTORYMESSAGE)
        End Set
    End Property

    Public Property TT_RETURNTOORDER As String Implements IRepository.TT_RETURNTOORDER
        Get
            Return _TT_RETURNTOORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_RETURNTOORDER, value, StringComparison.Ordinal) Then Return
            _TT_RETURNTOORDER = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RETURNTOORDER)
        End Set
    End Property

    ''' <summary>
    ''' TT_REWARDS, TT_REWARDSAPPSCANTHEQRCODE and TT_REWARDSCARD each keep their own string, so a
    ''' change to one leaves the other two as they were.
    ''' </summary>
    Public Property TT_REWARDS As String Implements IRepository.TT_REWARDS
        Get
            Return _TT_REWARDS
        End Get
        Set(value As String)
            If String.Equals(_TT_REWARDS, value, StringComparison.Ordinal) Then Return
            _TT_REWARDS = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REWARDS)
        End Set
    End Property

    Public Property TT_REWARDSAPPSCANTHEQRCODE As String Implements IRepository.TT_REWARDSAPPSCANTHEQRCODE
        Get
            Return _TT_REWARDSAPPSCANTHEQRCODE
        End Get
        Set(value As String)
            If String.Equals(_TT_REWARDSAPPSCANTHEQRCODE, value, StringComparison.Ordinal) Then Return
            _TT_REWARDSAPPSCANTHEQRCODE = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REWARDSAPPSCANTHEQRCODE)
        End Set
    End Property

    Public Property TT_REWARDSCARD As String Implements IRepository.TT_REWARDSCARD
        Get
            Return _TT_REWARDSCARD
        End Get
        Set(value As String)
            If String.Equals(_TT_REWARDSCARD, value, StringComparison.Ordinal) Then Return
            _TT_REWARDSCARD = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_REWARDSCARD)
        End Set
    End Property

    ''' <summary>
    ''' TT_ROOM, TT_ROOMCHARGE, TT_ROOMNAME and TT_ROOMSETTINGS follow the same guard, store and
    ''' notify steps, each with its own field and key.
    ''' </summary>
    Public Property TT_ROOM As String Implements IRepository.TT_ROOM
        Get
            Return _TT_ROOM
        End Get
        Set(value As String)
            If String.Equals(_TT_ROOM, value, StringComparison.Ordinal) Then Return
            _TT_ROOM = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_ROOM)
        End Set
    End Property

    Public Property TT_ROOMCHARGE As String Implements IRepository.TT_ROOMCHARGE
        Get
            Return _TT_ROOMCHARGE
        End Get
        Set(value As String)
            If String.Equals(_TT_ROOMCHARGE, value, StringComparison.Ordinal) Then Return
            _TT_ROOMCHARGE = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_ROOMCHARGE)
        End Set
    End Property

    Public Property TT_ROOMNAME As String Implements IRepository.TT_ROOMNAME
        Get
            Return _TT_ROOMNAME
        End Get
        Set(value As String)
            If String.Equals(_TT_ROOMNAME, value, StringComparison.Ordinal) Then Return
            _TT_ROOMNAME = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_ROOMNAME)
        End Set
    End Property

    Public Property TT_ROOMSETTINGS As String Implements IRepository.TT_ROOMSETTINGS
        Get
            Return _TT_ROOMSETTINGS
        End Get
        Set(value As String)
            If String.Equals(_TT_ROOMSETTINGS, value, StringComparison.Ordinal) Then Return
            _TT_ROOMSETTINGS = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_ROOMSETTINGS)
        End Set
    End Property

    Public Property TT_ROUTE As String Implements IRepository.TT_ROUTE
        Get
            Return _TT_ROUTE
        End Get
        Set(value As String)
            If String.Equals(_TT_ROUTE, value, StringComparison.Ordinal) Then Return
            _TT_ROUTE = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_ROUTE)
        End Set
    End Property

    Public Property TT_RUNENDOFDAY As String Implements IRepository.TT_RUNENDOFDAY
        Get
            Return _TT_RUNENDOFDAY
        End Get
        Set(value As String)
            If String.Equals(_TT_RUNENDOFDAY, value, StringComparison.Ordinal) Then Return
            _TT_RUNENDOFDAY = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_RUNENDOFDAY)
        End Set
    End Property

    ''' <summary>
    ''' TT_SALE, TT_SALESTODATE and TT_SALESTOTAL are separate values; assigning one does not clear
    ''' or notify the others.
    ''' </summary>
    Public Property TT_SALE As String Implements IRepository.TT_SALE
        Get
            Return _TT_SALE
        End Get
        Set(value As String)
            If String.Equals(_TT_SALE, value, StringComparison.Ordinal) Then Return
            _TT_SALE = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SALE)
        End Set
    End Property

    Public Property TT_SALESTODATE As String Implements IRepository.TT_SALESTODATE
        Get
            Return _TT_SALESTODATE
        End Get
        Set(value As String)
            If String.Equals(_TT_SALESTODATE, value, StringComparison.Ordinal) Then Return
            _TT_SALESTODATE = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SALESTODATE)
        End Set
    End Property

    Public Property TT_SALESTOTAL As String Implements IRepository.TT_SALESTOTAL
        Get
            Return _TT_SALESTOTAL
        End Get
        Set(value As String)
            If String.Equals(_TT_SALESTOTAL, value, StringComparison.Ordinal) Then Return
            _TT_SALESTOTAL = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SALESTOTAL)
        End Set
    End Property

    ''' <summary>
    ''' The six TT_SAVE properties from here down are independent strings with their own keys, so a
    ''' change to one raises exactly one notification.
    ''' </summary>
    Public Property TT_SAVE As String Implements IRepository.TT_SAVE
        Get
            Return _TT_SAVE
        End Get
        Set(value As String)
            If String.Equals(_TT_SAVE, value, StringComparison.Ordinal) Then Return
            _TT_SAVE = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SAVE)
        End Set
    End Property

    Public Property TT_SAVEANDDONOTSHOWAGAIN As String Implements IRepository.TT_SAVEANDDONOTSHOWAGAIN
        Get
            Return _TT_SAVEANDDONOTSHOWAGAIN
        End Get
        Set(value As String)
            If String.Equals(_TT_SAVEANDDONOTSHOWAGAIN, value, StringComparison.Ordinal) Then Return
            _TT_SAVEANDDONOTSHOWAGAIN = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SAVEANDDONOTSHOWAGAIN)
        End Set
    End Property

    Public Property TT_SAVEANYWAYOVERWRITECHANGES As String Implements IRepository.TT_SAVEANYWAYOVERWRITECHANGES
        Get
            Return _TT_SAVEANYWAYOVERWRITECHANGES
        End Get
        Set(value As String)
            If String.Equals(_TT_SAVEANYWAYOVERWRITECHANGES, value, StringComparison.Ordinal) Then Return
            _TT_SAVEANYWAYOVERWRITECHANGES = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SAVEANYWAYOVERWRITECHANGES)
        End Set
    End Property

    Public Property TT_SAVECHANGES As String Implements IRepository.TT_SAVECHANGES
        Get
            Return _TT_SAVECHANGES
        End Get
        Set(value As String)
            If String.Equals(_TT_SAVECHANGES, value, StringComparison.Ordinal) Then Return
            _TT_SAVECHANGES = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SAVECHANGES)
        End Set
    End Property

    Public Property TT_SAVENOTES As String Implements IRepository.TT_SAVENOTES
        Get
            Return _TT_SAVENOTES
        End Get
        Set(value As String)
            If String.Equals(_TT_SAVENOTES, value, StringComparison.Ordinal) Then Return
            _TT_SAVENOTES = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SAVENOTES)
        End Set
    End Property

    Public Property TT_SAVEPAYMENT As String Implements IRepository.TT_SAVEPAYMENT
        Get
            Return _TT_SAVEPAYMENT
        End Get
        Set(value As String)
            If String.Equals(_TT_SAVEPAYMENT, value, StringComparison.Ordinal) Then Return
            _TT_SAVEPAYMENT = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SAVEPAYMENT)
        End Set
    End Property

    ''' <summary>
    ''' Only text is stored here; no weight is read or converted, and "1.0" and "1.00" count as
    ''' different strings.
    ''' </summary>
    Public Property TT_SCALEWEIGHT As String Implements IRepository.TT_SCALEWEIGHT
        Get
            Return _TT_SCALEWEIGHT
        End Get
        Set(value As String)
            If String.Equals(_TT_SCALEWEIGHT, value, StringComparison.Ordinal) Then Return
            _TT_SCALEWEIGHT = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SCALEWEIGHT)
        End Set
    End Property

    Public Property TT_SCANTHEBARCODEORENTERTHEORDERNUMBER As String Implements IRepository.TT_SCANTHEBARCODEORENTERTHEORDERNUMBER
        Get
            Return _TT_SCANTHEBARCODEORENTERTHEORDERNUMBER
        End Get
        Set(value As String)
            If String.Equals(_TT_SCANTHEBARCODEORENTERTHEORDERNUMBER, value, StringComparison.Ordinal) Then Return
            _TT_SCANTHEBARCODEORENTERTHEORDERNUMBER = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SCANTHEBARCODEORENTERTHEORDERNUMBER)
        End Set
    End Property

    Public Property TT_SCANTHEEMPLOYEEBADGE As String Implements IRepository.TT_SCANTHEEMPLOYEEBADGE
        Get
            Return _TT_SCANTHEEMPLOYEEBADGE
        End Get
        Set(value As String)
            If String.Equals(_TT_SCANTHEEMPLOYEEBADGE, value, StringComparison.Ordinal) Then Return
            _TT_SCANTHEEMPLOYEEBADGE = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SCANTHEEMPLOYEEBADGE)
        End Set
    End Property

    ''' <summary>
    ''' TT_SCHEDULE and TT_SCHEDULED differ only by a final letter; each setter must pass its own
    ''' key, or listeners of one would be told about the other.
    ''' </summary>
    Public Property TT_SCHEDULE As String Implements IRepository.TT_SCHEDULE
        Get
            Return _TT_SCHEDULE
        End Get
        Set(value As String)
            If String.Equals(_TT_SCHEDULE, value, StringComparison.Ordinal) Then Return
            _TT_SCHEDULE = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SCHEDULE)
        End Set
    End Property

    Public Property TT_SCHEDULED As String Implements IRepository.TT_SCHEDULED
        Get
            Return _TT_SCHEDULED
        End Get
        Set(value As String)
            If String.Equals(_TT_SCHEDULED, value, StringComparison.Ordinal) Then Return
            _TT_SCHEDULED = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SCHEDULED)
        End Set
    End Property

    ''' <summary>
    ''' TT_SEARCH and the TT_SEARCHBY properties after it each notify only under their own key, so
    ''' changing one search text never notifies for the others.
    ''' </summary>
    Public Property TT_SEARCH As String Implements IRepository.TT_SEARCH
        Get
            Return _TT_SEARCH
        End Get
        Set(value As String)
            If String.Equals(_TT_SEARCH, value, StringComparison.Ordinal) Then Return
            _TT_SEARCH = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SEARCH)
        End Set
    End Property

    Public Property TT_SEARCHBYITEM As String Implements IRepository.TT_SEARCHBYITEM
        Get
            Return _TT_SEARCHBYITEM
        End Get
        Set(value As String)
            If String.Equals(_TT_SEARCHBYITEM, value, StringComparison.Ordinal) Then Return
            _TT_SEARCHBYITEM = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SEARCHBYITEM)
        End Set
    End Property

    Public Property TT_SEARCHBYNAME As String Implements IRepository.TT_SEARCHBYNAME
        Get
            Return _TT_SEARCHBYNAME
        End Get
        Set(value As String)
            If String.Equals(_TT_SEARCHBYNAME, value, StringComparison.Ordinal) Then Return
            _TT_SEARCHBYNAME = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SEARCHBYNAME)
        End Set
    End Property

    Public Property TT_SEARCHBYORDERNUMBER As String Implements IRepository.TT_SEARCHBYORDERNUMBER
        Get
            Return _TT_SEARCHBYORDERNUMBER
        End Get
        Set(value As String)
            If String.Equals(_TT_SEARCHBYORDERNUMBER, value, StringComparison.Ordinal) Then Return
            _TT_SEARCHBYORDERNUMBER = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SEARCHBYORDERNUMBER)
        End Set
    End Property

    Public Property TT_SEARCHBYPLU As String Implements IRepository.TT_SEARCHBYPLU
        Get
            Return _TT_SEARCHBYPLU
        End Get
        Set(value As String)
            If String.Equals(_TT_SEARCHBYPLU, value, StringComparison.Ordinal) Then Return
            _TT_SEARCHBYPLU = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SEARCHBYPLU)
        End Set
    End Property

    Public Property TT_SEARCHBYSKU As String Implements IRepository.TT_SEARCHBYSKU
        Get
            Return _TT_SEARCHBYSKU
        End Get
        Set(value As String)
            If String.Equals(_TT_SEARCHBYSKU, value, StringComparison.Ordinal) Then Return
            _TT_SEARCHBYSKU = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SEARCHBYSKU)
        End Set
    End Property

    Public Property TT_SEARCHMENUITEMS As String Implements IRepository.TT_SEARCHMENUITEMS
        Get
            Return _TT_SEARCHMENUITEMS
        End Get
        Set(value As String)
            If String.Equals(_TT_SEARCHMENUITEMS, value, StringComparison.Ordinal) Then Return
            _TT_SEARCHMENUITEMS = value
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SEARCHMENUITEMS)
        End Set
    End Property

    ''' <summary>
    ''' Clearing the text with Nothing or "" is still a change if the field held anything else, and
    ''' listeners are told like any other update.
    ''' </summary>
    Public Property TT_SEARCHRESULTSCLEARED As String Implements IRepository.TT_SEARCHRESULTSCLEARED
        Get
            Return _TT_SEARCHRESULTSCLEARED
        End Get
        Set(value As String)
            If String.Equals(_TT_SEARCHRESULTSCLEARED, value, StringComparison.Ordinal) Then Return
            _TT_SEARCHRESULTSCLEARED = value
            ' Any new text property added to this region needs the same steps in this order:
            ' ordinal guard, assignment, then notification with its own key.
            NotifyPropertyChanged(DalneTra.PropertyKeys.TT_SEARCHRESULTSCLEARED)
        End Set
    End Property

#End Region

End Class
