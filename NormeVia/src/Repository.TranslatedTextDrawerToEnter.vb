' Keeps a set of text values on Repository as string properties, each wired by its Implements
' clause to the IRepository member of the same name. Every setter follows one sequence: compare
' the incoming string with the stored one using ordinal comparison, return at once if they match,
' otherwise store the new text and then call SendPropertyChanged with the matching key from
' DalneTra.Properties. Getters hand back the stored string untouched, with no fallback or
' conversion. Because Repository is declared Partial, the INotifyPropertyChanged and IRepository
' implementations listed on this declaration apply to the whole class.
Imports System.ComponentModel
Partial Public Class Repository
    Implements INotifyPropertyChanged, IRepository
    
    #Region "properties"
    ''' <summary>
    ''' The Implements clause ties this property to IRepository.TT_DRAWERCOUNTBALANCED, so renaming
    ''' the interface member without editing this clause is a compile error, and so is removing this
    ''' property while the interface still declares it.
    ''' </summary>
    Public Property TT_DRAWERCOUNTBALANCED As String Implements IRepository.TT_DRAWERCOUNTBALANCED
        Get
            ' No trimming, defaulting or lookup happens on read: whatever string was last stored,
            ' including Nothing or an empty string, is exactly what the caller gets.
            Return _TT_DRAWERCOUNTBALANCED
        End Get
        Set(value As String)
            ' Ordinal comparison checks UTF-16 code units one by one, so "Balanced" and "balanced"
            ' count as different and the setter carries on. Writing "Balanced" twice in a row
            ' returns here on the second call and raises nothing.
            If String.Equals(_TT_DRAWERCOUNTBALANCED, value, StringComparison.Ordinal) Then Return
            ' The value is stored before notifying, so a listener that reads
            ' TT_DRAWERCOUNTBALANCED from inside its handler gets the new text. Swapping this line
            ' with the next would let handlers read the old value.
            _TT_DRAWERCOUNTBALANCED = value
            ' The key comes from DalneTra.Properties and matches this property's own name. Passing
            ' another property's key would make listeners refresh the wrong value while this one
            ' silently went stale.
            SendPropertyChanged(DalneTra.Properties.TT_DRAWERCOUNTBALANCED)
        End Set
    End Property
    Public Property TT_DRAWERCOUNTCORRECT As String Implements IRepository.TT_DRAWERCOUNTCORRECT
        Get
            ' Strings are immutable in .NET, so a caller holding the returned reference cannot
            ' change what this property stores. Only the setter below can replace it.
            Return _TT_DRAWERCOUNTCORRECT
        End Get
        Set(value As String)
            ' String.Equals returns True for two Nothing values, so clearing an already cleared
            ' value stays silent. Nothing compared with an empty string returns False, so
            ' replacing Nothing with "" raises a notification even though both may look blank.
            If String.Equals(_TT_DRAWERCOUNTCORRECT, value, StringComparison.Ordinal) Then Return
            _TT_DRAWERCOUNTCORRECT = value
            ' A notification goes out once for each effective change and never for a rejected
            ' equal write. A listener can therefore treat each notification for this key as
            ' exactly one new stored value.
            SendPropertyChanged(DalneTra.Properties.TT_DRAWERCOUNTCORRECT)
        End Set
    End Property
    Public Property TT_DRAWERCOUNTOVER As String Implements IRepository.TT_DRAWERCOUNTOVER
        Get
            Return _TT_DRAWERCOUNTOVER
        End Get
        Set(value As String)
            ' The comparison ignores culture. A composed accented letter and the same letter built
            ' from a base plus a combining mark are different strings here, so an update is
            ' triggered even if the two render alike.
            If String.Equals(_TT_DRAWERCOUNTOVER, value, StringComparison.Ordinal) Then Return
            _TT_DRAWERCOUNTOVER = value
            SendPropertyChanged(DalneTra.Properties.TT_DRAWERCOUNTOVER)
        End Set
    End Property
    Public Property TT_DRAWERCOUNTSHORT As String Implements IRepository.TT_DRAWERCOUNTSHORT
        Get
            Return _TT_DRAWERCOUNTSHORT
        End Get
        Set(value As String)
            ' Whitespace counts: "Short" and "Short " differ, so text that arrives padded or
            ' trimmed differently from the stored copy produces a change and a notification.
            If String.Equals(_TT_DRAWERCOUNTSHORT, value, StringComparison.Ordinal) Then Return
            _TT_DRAWERCOUNTSHORT = value
            ' SendPropertyChanged is reached only after the guard and the store have both run. A
            ' listener is therefore never told about a value that was not actually saved.
            SendPropertyChanged(DalneTra.Properties.TT_DRAWERCOUNTSHORT)
        End Set
    End Property
    Public Property TT_DRAWEROPEN As String Implements IRepository.TT_DRAWEROPEN
        Get
            Return _TT_DRAWEROPEN
        End Get
        Set(value As String)
            ' Worked sequence: the stored value is Nothing, set "Open" (notifies), set "Open"
            ' (returns at this line), set "OPEN" (notifies). Three writes produce two
            ' notifications.
            If String.Equals(_TT_DRAWEROPEN, value, StringComparison.Ordinal) Then Return
            _TT_DRAWEROPEN = value
            SendPropertyChanged(DalneTra.Properties.TT_DRAWEROPEN)
        End Set
    End Property
    ''' <summary>
    ''' Adding another property means adding a backing field, an IRepository member and a
    ''' DalneTra.Properties key, then a property shaped like this one. Leaving out the interface
    ''' member or the key stops the project from compiling.
    ''' </summary>
    Public Property TT_DRAWERREPORT As String Implements IRepository.TT_DRAWERREPORT
        Get
            Return _TT_DRAWERREPORT
        End Get
        Set(value As String)
            If String.Equals(_TT_DRAWERREPORT, value, StringComparison.Ordinal) Then Return
            _TT_DRAWERREPORT = value
            ' This key is separate from TT_DRAWERREPORT's siblings such as TT_DRIVERREPORT. A view
            ' bound to both reports must listen for each key on its own.
            SendPropertyChanged(DalneTra.Properties.TT_DRAWERREPORT)
        End Set
    End Property
    Public Property TT_DRAWERRESET As String Implements IRepository.TT_DRAWERRESET
        Get
            Return _TT_DRAWERRESET
        End Get
        Set(value As String)
            ' Equality is checked before anything else, so re-assigning the current text skips
            ' both the field write and the notification. The order of these three lines is the
            ' same in every setter here.
            If String.Equals(_TT_DRAWERRESET, value, StringComparison.Ordinal) Then Return
            _TT_DRAWERRESET = value
            SendPropertyChanged(DalneTra.Properties.TT_DRAWERRESET)
        End Set
    End Property
    ''' <summary>
    ''' Visual Basic identifiers are case-insensitive. This mixed-case name stands apart from
    ''' TT_DRAWERRESET only through its Id suffix, and a new property that differed from an existing
    ''' one only in casing would clash at compile time.
    ''' </summary>
    Public Property TT_DrawerResetId As String Implements IRepository.TT_DrawerResetId
        Get
            Return _TT_DrawerResetId
        End Get
        Set(value As String)
            If String.Equals(_TT_DrawerResetId, value, StringComparison.Ordinal) Then Return
            _TT_DrawerResetId = value
            ' The key uses the same mixed casing as the property and the interface member. Keep
            ' all three in step when renaming, or the Implements link or the key reference will
            ' fail to compile.
            SendPropertyChanged(DalneTra.Properties.TT_DrawerResetId)
        End Set
    End Property
    Public Property TT_DRAWERSTART As String Implements IRepository.TT_DRAWERSTART
        Get
            Return _TT_DRAWERSTART
        End Get
        Set(value As String)
            If String.Equals(_TT_DRAWERSTART, value, StringComparison.Ordinal) Then Return
            _TT_DRAWERSTART = value
            ' Notifications are per property. Changing TT_DRAWERSTART says nothing about
            ' TT_DRAWERSTARTAMOUNT, even though one name is a prefix of the other.
            SendPropertyChanged(DalneTra.Properties.TT_DRAWERSTART)
        End Set
    End Property
    Public Property TT_DRAWERSTARTAMOUNT As String Implements IRepository.TT_DRAWERSTARTAMOUNT
        Get
            Return _TT_DRAWERSTARTAMOUNT
        End Get
        Set(value As String)
            ' The amount is held as text and nothing here parses or validates it. "10" and "10.00"
            ' are different strings, so switching between them raises a notification although the
            ' number is the same.
            If String.Equals(_TT_DRAWERSTARTAMOUNT, value, StringComparison.Ordinal) Then Return
            _TT_DRAWERSTARTAMOUNT = value
            SendPropertyChanged(DalneTra.Properties.TT_DRAWERSTARTAMOUNT)
        End Set
    End Property
    Public Property TT_DRAWERSTARTAMOUNTDESCRIPTION As String Implements IRepository.TT_DRAWERSTARTAMOUNTDESCRIPTION
        Get
            Return _TT_DRAWERSTARTAMOUNTDESCRIPTION
        End Get
        Set(value As String)
            ' Changing TT_DRAWERSTARTAMOUNT does not announce this description. A display that
            ' shows both together has to react to both keys.
            If String.Equals(_TT_DRAWERSTARTAMOUNTDESCRIPTION, value, StringComparison.Ordinal) Then Return
            _TT_DRAWERSTARTAMOUNTDESCRIPTION = value
            SendPropertyChanged(DalneTra.Properties.TT_DRAWERSTARTAMOUNTDESCRIPTION)
        End Set
    End Property
    ''' <summary>
    ''' This exact spelling is shared by the IRepository member and the DalneTra.Properties key.
    ''' Changing the spelling in only one of those places breaks either the Implements link or the
    ''' key reference.
    ''' </summary>
    Public Property TT_DRINKRECIPIES As String Implements IRepository.TT_DRINKRECIPIES
        Get
            Return _TT_DRINKRECIPIES
        End Get
        Set(value As String)
            If String.Equals(_TT_DRINKRECIPIES, value, StringComparison.Ordinal) Then Return
            _TT_DRINKRECIPIES = value
            SendPropertyChanged(DalneTra.Properties.TT_DRINKRECIPIES)
        End Set
    End Property
    Public Property TT_Driver As String Implements IRepository.TT_Driver
        Get
            Return _TT_Driver
        End Get
        Set(value As String)
            ' Worked case for the mixed-case name: setting "Driver" when "driver" is stored fails
            ' the ordinal check, so the new casing is saved and a notification follows.
            If String.Equals(_TT_Driver, value, StringComparison.Ordinal) Then Return
            _TT_Driver = value
            SendPropertyChanged(DalneTra.Properties.TT_Driver)
        End Set
    End Property
    Public Property TT_DRIVERLIABILITIES As String Implements IRepository.TT_DRIVERLIABILITIES
        Get
            Return _TT_DRIVERLIABILITIES
        End Get
        Set(value As String)
            ' The guard compares only against this property's own field, never against other
            ' properties, so two properties may hold identical text and each still notifies on its
            ' own writes.
            If String.Equals(_TT_DRIVERLIABILITIES, value, StringComparison.Ordinal) Then Return
            _TT_DRIVERLIABILITIES = value
            SendPropertyChanged(DalneTra.Properties.TT_DRIVERLIABILITIES)
        End Set
    End Property
    Public Property TT_DRIVERLIABILITYREPORT As String Implements IRepository.TT_DRIVERLIABILITYREPORT
        Get
            Return _TT_DRIVERLIABILITYREPORT
        End Get
        Set(value As String)
            If String.Equals(_TT_DRIVERLIABILITYREPORT, value, StringComparison.Ordinal) Then Return
            _TT_DRIVERLIABILITYREPORT = value
            ' The key passed here is TT_DRIVERLIABILITYREPORT, not TT_DRIVERLIABILITIES from the
            ' property above. The two names are close, so check which key a copied setter passes.
            SendPropertyChanged(DalneTra.Properties.TT_DRIVERLIABILITYREPORT)
        End Set
    End Property
    Public Property TT_DRIVERREPORT As String Implements IRepository.TT_DRIVERREPORT
        Get
            Return _TT_DRIVERREPORT
        End Get
        Set(value As String)
            If String.Equals(_TT_DRIVERREPORT, value, StringComparison.Ordinal) Then Return
            _TT_DRIVERREPORT = value
            SendPropertyChanged(DalneTra.Properties.TT_DRIVERREPORT)
        End Set
    End Property
    ''' <summary>
    ''' Keep the name as it stands. The interface member and the key share it, and the setter
    ''' follows the same compare, store and notify sequence as the rest.
    ''' </summary>
    Public Property TT_DRW As String Implements IRepository.TT_DRW
        Get
            Return _TT_DRW
        End Get
        Set(value As String)
            If String.Equals(_TT_DRW, value, StringComparison.Ordinal) Then Return
            _TT_DRW = value
            SendPropertyChanged(DalneTra.Properties.TT_DRW)
        End Set
    End Property
    Public Property TT_DUE As String Implements IRepository.TT_DUE
        Get
            Return _TT_DUE
        End Get
        Set(value As String)
            ' Worked sequence: set "A" (notifies), set "A" (silent), set "B" (notifies), set "A"
            ' (notifies). Only writes that differ from the immediately stored value count, not
            ' from any earlier one.
            If String.Equals(_TT_DUE, value, StringComparison.Ordinal) Then Return
            _TT_DUE = value
            SendPropertyChanged(DalneTra.Properties.TT_DUE)
        End Set
    End Property
    Public Property TT_DURATION As String Implements IRepository.TT_DURATION
        Get
            Return _TT_DURATION
        End Get
        Set(value As String)
            ' The duration is stored as given. "90" and "1:30" are simply different strings here,
            ' and any meaning is left to whoever reads the property.
            If String.Equals(_TT_DURATION, value, StringComparison.Ordinal) Then Return
            _TT_DURATION = value
            SendPropertyChanged(DalneTra.Properties.TT_DURATION)
        End Set
    End Property
    Public Property TT_EDIT As String Implements IRepository.TT_EDIT
        Get
            Return _TT_EDIT
        End Get
        Set(value As String)
            If String.Equals(_TT_EDIT, value, StringComparison.Ordinal) Then Return
            _TT_EDIT = value
            ' TT_EDIT and the TT_EDIT... properties below are fully independent. Setting TT_EDIT
            ' never raises TT_EDITCUSTOMER, TT_EDITLIMIT, TT_EDITNAME, TT_EDITRESERVATION or
            ' TT_EDITWAITINGLISTENTRY.
            SendPropertyChanged(DalneTra.Properties.TT_EDIT)
        End Set
    End Property
    Public Property TT_EDITCUSTOMER As String Implements IRepository.TT_EDITCUSTOMER
        Get
            Return _TT_EDITCUSTOMER
        End Get
        Set(value As String)
            If String.Equals(_TT_EDITCUSTOMER, value, StringComparison.Ordinal) Then Return
            _TT_EDITCUSTOMER = value
            SendPropertyChanged(DalneTra.Properties.TT_EDITCUSTOMER)
        End Set
    End Property
    Public Property TT_EDITLIMIT As String Implements IRepository.TT_EDITLIMIT
        Get
            Return _TT_EDITLIMIT
        End Get
        Set(value As String)
            ' Setting the same text that is already stored returns before the field write, so this
            ' property's notification cannot fire twice in a row for one unchanged value.
            If String.Equals(_TT_EDITLIMIT, value, StringComparison.Ordinal) Then Return
            _TT_EDITLIMIT = value
            SendPropertyChanged(DalneTra.Properties.TT_EDITLIMIT)
        End Set
    End Property
    Public Property TT_EDITNAME As String Implements IRepository.TT_EDITNAME
        Get
            Return _TT_EDITNAME
        End Get
        Set(value As String)
            If String.Equals(_TT_EDITNAME, value, StringComparison.Ordinal) Then Return
            _TT_EDITNAME = value
            SendPropertyChanged(DalneTra.Properties.TT_EDITNAME)
        End Set
    End Property
    Public Property TT_EDITRESERVATION As String Implements IRepository.TT_EDITRESERVATION
        Get
            Return _TT_EDITRESERVATION
        End Get
        Set(value As String)
            If String.Equals(_TT_EDITRESERVATION, value, StringComparison.Ordinal) Then Return
            _TT_EDITRESERVATION = value
            SendPropertyChanged(DalneTra.Properties.TT_EDITRESERVATION)
        End Set
    End Property
    Public Property TT_EDITWAITINGLISTENTRY As String Implements IRepository.TT_EDITWAITINGLISTENTRY
        Get
            Return _TT_EDITWAITINGLISTENTRY
        End Get
        Set(value As String)
            ' Long names get no special handling. The guard, store and notify steps are the same
            ' as in the short properties, so any change to the shared pattern has to be made in
            ' each property separately.
            If String.Equals(_TT_EDITWAITINGLISTENTRY, value, StringComparison.Ordinal) Then Return
            _TT_EDITWAITINGLISTENTRY = value
            SendPropertyChanged(DalneTra.Properties.TT_EDITWAITINGLISTENTRY)
        End Set
    End Property
    Public Property TT_ELAPSEDTIME As String Implements IRepository.TT_ELAPSEDTIME
        Get
            Return _TT_ELAPSEDTIME
        End Get
        Set(value As String)
            ' If a caller rewrites this value repeatedly, only writes whose text differs from the
            ' stored one, for example "00:05" followed by "00:06", reach SendPropertyChanged.
            ' Repeating "00:06" stays silent.
            If String.Equals(_TT_ELAPSEDTIME, value, StringComparison.Ordinal) Then Return
            _TT_ELAPSEDTIME = value
            SendPropertyChanged(DalneTra.Properties.TT_ELAPSEDTIME)
        End Set
    End Property
    Public Property TT_EMAIL As String Implements IRepository.TT_EMAIL
        Get
            Return _TT_EMAIL
        End Get
        Set(value As String)
            ' The text is stored exactly as given, with no format check. Values that differ only
            ' in letter case count as separate values here and each change notifies.
            If String.Equals(_TT_EMAIL, value, StringComparison.Ordinal) Then Return
            _TT_EMAIL = value
            SendPropertyChanged(DalneTra.Properties.TT_EMAIL)
        End Set
    End Property
    Public Property TT_EMAILMESSAGEBODY As String Implements IRepository.TT_EMAILMESSAGEBODY
        Get
            Return _TT_EMAILMESSAGEBODY
        End Get
        Set(value As String)
            ' Line endings take part in the ordinal comparison. A body that differs only in CR LF
            ' versus LF line breaks counts as changed and raises a notification.
            If String.Equals(_TT_EMAILMESSAGEBODY, value, StringComparison.Ordinal) Then Return
            _TT_EMAILMESSAGEBODY = value
            SendPropertyChanged(DalneTra.Properties.TT_EMAILMESSAGEBODY)
        End Set
    End Property
    Public Property TT_EMAILMESSAGESUBJECT As String Implements IRepository.TT_EMAILMESSAGESUBJECT
        Get
            Return _TT_EMAILMESSAGESUBJECT
        End Get
        Set(value As String)
            ' The subject and the body notify under separate keys. Updating both means two setter
            ' calls and, when both texts change, two notifications.
            If String.Equals(_TT_EMAILMESSAGESUBJECT, value, StringComparison.Ordinal) Then Return
            _TT_EMAILMESSAGESUBJECT = value
            SendPropertyChanged(DalneTra.Properties.TT_EMAILMESSAGESUBJECT)
        End Set
    End Property
    Public Property TT_EMPLOYEE As String Implements IRepository.TT_EMPLOYEE
        Get
            Return _TT_EMPLOYEE
        End Get
        Set(value As String)
            If String.Equals(_TT_EMPLOYEE, value, StringComparison.Ordinal) Then Return
            _TT_EMPLOYEE = value
            SendPropertyChanged(DalneTra.Properties.TT_EMPLOYEE)
        End Set
    End Property
    Public Property TT_EMPLOYEEBANKING As String Implements IRepository.TT_EMPLOYEEBANKING
        Get
            Return _TT_EMPLOYEEBANKING
        End Get
        Set(value As String)
            If String.Equals(_TT_EMPLOYEEBANKING, value, StringComparison.Ordinal) Then Return
            _TT_EMPLOYEEBANKING = value
            ' The setter does not check whether the text is empty. Assigning "" over a non-empty
            ' value is an ordinary change and notifies like any other.
            SendPropertyChanged(DalneTra.Properties.TT_EMPLOYEEBANKING)
        End Set
    End Property
    Public Property TT_EMPLOYEECLOCKIN As String Implements IRepository.TT_EMPLOYEECLOCKIN
        Get
            Return _TT_EMPLOYEECLOCKIN
        End Get
        Set(value As String)
            If String.Equals(_TT_EMPLOYEECLOCKIN, value, StringComparison.Ordinal) Then Return
            _TT_EMPLOYEECLOCKIN = value
            SendPropertyChanged(DalneTra.Properties.TT_EMPLOYEECLOCKIN)
        End Set
    End Property
    Public Property TT_EMPLOYEESTATUS As String Implements IRepository.TT_EMPLOYEESTATUS
        Get
            Return _TT_EMPLOYEESTATUS
        End Get
        Set(value As String)
            If String.Equals(_TT_EMPLOYEESTATUS, value, StringComparison.Ordinal) Then Return
            _TT_EMPLOYEESTATUS = value
            SendPropertyChanged(DalneTra.Properties.TT_EMPLOYEESTATUS)
        End Set
    End Property
    Public Property TT_ENABLED As String Implements IRepository.TT_ENABLED
        Get
            Return _TT_ENABLED
        End Get
        Set(value As String)
            ' TT_ENABLED holds a String, not a Boolean. "True" and "true" are different stored
            ' values, and neither is converted or interpreted here.
            If String.Equals(_TT_ENABLED, value, StringComparison.Ordinal) Then Return
            _TT_ENABLED = value
            SendPropertyChanged(DalneTra.Properties.TT_ENABLED)
        End Set
    End Property
    Public Property TT_ENDDATE As String Implements IRepository.TT_ENDDATE
        Get
            Return _TT_ENDDATE
        End Get
        Set(value As String)
            ' Nothing here parses the value as a date. Two strings naming the same day in
            ' different formats differ ordinally, so swapping one for the other triggers a
            ' notification.
            If String.Equals(_TT_ENDDATE, value, StringComparison.Ordinal) Then Return
            _TT_ENDDATE = value
            SendPropertyChanged(DalneTra.Properties.TT_ENDDATE)
        End Set
    End Property
    Public Property TT_ENDOFDAY As String Implements IRepository.TT_ENDOFDAY
        Get
            Return _TT_ENDOFDAY
        End Get
        Set(value As String)
            If String.Equals(_TT_ENDOFDAY, value, StringComparison.Ordinal) Then Return
            _TT_ENDOFDAY = value
            ' TT_ENDOFDAY and its TT_ENDOFDAY... siblings share a prefix but not a key. Changing
            ' this one leaves the confirmation, disabled and note properties unannounced.
            SendPropertyChanged(DalneTra.Properties.TT_ENDOFDAY)
        End Set
    End Property
    Public Property TT_ENDOFDAYCONFIRMATION As String Implements IRepository.TT_ENDOFDAYCONFIRMATION
        Get
            Return _TT_ENDOFDAYCONFIRMATION
        End Get
        Set(value As String)
            If String.Equals(_TT_ENDOFDAYCONFIRMATION, value, StringComparison.Ordinal) Then Return
            _TT_ENDOFDAYCONFIRMATION = value
            SendPropertyChanged(DalneTra.Properties.TT_ENDOFDAYCONFIRMATION)
        End Set
    End Property
    Public Property TT_ENDOFDAYDISABLED As String Implements IRepository.TT_ENDOFDAYDISABLED
        Get
            Return _TT_ENDOFDAYDISABLED
        End Get
        Set(value As String)
            If String.Equals(_TT_ENDOFDAYDISABLED, value, StringComparison.Ordinal) Then Return
            _TT_ENDOFDAYDISABLED = value
            SendPropertyChanged(DalneTra.Properties.TT_ENDOFDAYDISABLED)
        End Set
    End Property
    Public Property TT_ENDOFDAYNOTE As String Implements IRepository.TT_ENDOFDAYNOTE
        Get
            Return _TT_ENDOFDAYNOTE
        End Get
        Set(value As String)
            If String.Equals(_TT_ENDOFDAYNOTE, value, StringComparison.Ordinal) Then Return
            _TT_ENDOFDAYNOTE = value
            ' The note is kept verbatim, including leading or trailing blanks. A write that only
            ' adds a trailing space still passes the guard and notifies.
            SendPropertyChanged(DalneTra.Properties.TT_ENDOFDAYNOTE)
        End Set
    End Property
    Public Property TT_ENDSHIFT As String Implements IRepository.TT_ENDSHIFT
        Get
            Return _TT_ENDSHIFT
        End Get
        Set(value As String)
            If String.Equals(_TT_ENDSHIFT, value, StringComparison.Ordinal) Then Return
            _TT_ENDSHIFT = value
            ' TT_ENDSHIFT and the driver-message, log and server-message properties below are
            ' updated and announced separately. A caller that sets several of them triggers one
            ' notification per changed property.
            SendPropertyChanged(DalneTra.Properties.TT_ENDSHIFT)
        End Set
    End Property
    Public Property TT_ENDSHIFTDRIVERMESSAGE As String Implements IRepository.TT_ENDSHIFTDRIVERMESSAGE
        Get
            Return _TT_ENDSHIFTDRIVERMESSAGE
        End Get
        Set(value As String)
            If String.Equals(_TT_ENDSHIFTDRIVERMESSAGE, value, StringComparison.Ordinal) Then Return
            _TT_ENDSHIFTDRIVERMESSAGE = value
            SendPropertyChanged(DalneTra.Properties.TT_ENDSHIFTDRIVERMESSAGE)
        End Set
    End Property
    Public Property TT_ENDSHIFTLOG As String Implements IRepository.TT_ENDSHIFTLOG
        Get
            Return _TT_ENDSHIFTLOG
        End Get
        Set(value As String)
            If String.Equals(_TT_ENDSHIFTLOG, value, StringComparison.Ordinal) Then Return
            _TT_ENDSHIFTLOG = value
            ' A notification is raised only when the whole text differs. Appending to a log string
            ' therefore means assigning the full new string, and each distinct result notifies
            ' once.
            SendPropertyChanged(DalneTra.Properties.TT_ENDSHIFTLOG)
        End Set
    End Property
    Public Property TT_ENDSHIFTSERVERMESSAGE As String Implements IRepository.TT_ENDSHIFTSERVERMESSAGE
        Get
            Return _TT_ENDSHIFTSERVERMESSAGE
        End Get
        Set(value As String)
            If String.Equals(_TT_ENDSHIFTSERVERMESSAGE, value, StringComparison.Ordinal) Then Return
            _TT_ENDSHIFTSERVERMESSAGE = value
            SendPropertyChanged(DalneTra.Properties.TT_ENDSHIFTSERVERMESSAGE)
        End Set
    End Property
    Public Property TT_ENTERAMOUNTREMOVEDFROMCASHDRAWER As String Implements IRepository.TT_ENTERAMOUNTREMOVEDFROMCASHDRAWER
        Get
            Return _TT_ENTERAMOUNTREMOVEDFROMCASHDRAWER
        End Get
        Set(value As String)
            If String.Equals(_TT_ENTERAMOUNTREMOVEDFROMCASHDRAWER, value, StringComparison.Ordinal) Then Return
            _TT_ENTERAMOUNTREMOVEDFROMCASHDRAWER = value
            ' The Implements name, the backing field and the DalneTra.Properties key all repeat
            ' this long identifier exactly. A rename has to touch every one of them.
            SendPropertyChanged(DalneTra.Properties.TT_ENTERAMOUNTREMOVEDFROMCASHDRAWER)
        End Set
    End Property
    Public Property TT_ENTERANYPARTOFTHEITEMNAME As String Implements IRepository.TT_ENTERANYPARTOFTHEITEMNAME
        Get
            Return _TT_ENTERANYPARTOFTHEITEMNAME
        End Get
        Set(value As String)
            If String.Equals(_TT_ENTERANYPARTOFTHEITEMNAME, value, StringComparison.Ordinal) Then Return
            _TT_ENTERANYPARTOFTHEITEMNAME = value
            SendPropertyChanged(DalneTra.Properties.TT_ENTERANYPARTOFTHEITEMNAME)
        End Set
    End Property
    Public Property TT_ENTERAPASSWORD As String Implements IRepository.TT_ENTERAPASSWORD
        Get
            Return _TT_ENTERAPASSWORD
        End Get
        Set(value As String)
            ' The text is compared and stored like every other value here, with no masking or
            ' transformation in this property.
            If String.Equals(_TT_ENTERAPASSWORD, value, StringComparison.Ordinal) Then Return
            _TT_ENTERAPASSWORD = value
            SendPropertyChanged(DalneTra.Properties.TT_ENTERAPASSWORD)
        End Set
    End Property
    Public Property TT_ENTERAUSERNAME As String Implements IRepository.TT_ENTERAUSERNAME
        Get
            Return _TT_ENTERAUSERNAME
        End Get
        Set(value As String)
            If String.Equals(_TT_ENTERAUSERNAME, value, StringComparison.Ordinal) Then Return
            _TT_ENTERAUSERNAME = value
            SendPropertyChanged(DalneTra.Properties.TT_ENTERAUSERNAME)
        End Set
    End Property
    Public Property TT_ENTERCASHTIPSRECEIVED As String Implements IRepository.TT_ENTERCASHTIPSRECEIVED
        Get
            Return _TT_ENTERCASHTIPSRECEIVED
        End Get
        Set(value As String)
            If String.Equals(_TT_ENTERCASHTIPSRECEIVED, value, StringComparison.Ordinal) Then Return
            _TT_ENTERCASHTIPSRECEIVED = value
            ' Example: with "Enter tips" stored, assigning "Enter tips" returns at this line.
            ' Assigning "Enter Tips" passes, is stored, and produces one notification.
            SendPropertyChanged(DalneTra.Properties.TT_ENTERCASHTIPSRECEIVED)
        End Set
    End Property
    Public Property TT_ENTERNAME As String Implements IRepository.TT_ENTERNAME
        Get
            Return _TT_ENTERNAME
        End Get
        Set(value As String)
            If String.Equals(_TT_ENTERNAME, value, StringComparison.Ordinal) Then Return
            _TT_ENTERNAME = value
            SendPropertyChanged(DalneTra.Properties.TT_ENTERNAME)
        End Set
    End Property
    Public Property TT_ENTERTHEAMOUNT As String Implements IRepository.TT_ENTERTHEAMOUNT
        Get
            Return _TT_ENTERTHEAMOUNT
        End Get
        Set(value As String)
            If String.Equals(_TT_ENTERTHEAMOUNT, value, StringComparison.Ordinal) Then Return
            _TT_ENTERTHEAMOUNT = value
            SendPropertyChanged(DalneTra.Properties.TT_ENTERTHEAMOUNT)
        End Set
    End Property
    Public Property TT_ENTERTHEAMOUNTLESSGRATUITY As String Implements IRepository.TT_ENTERTHEAMOUNTLESSGRATUITY
        Get
            Return _TT_ENTERTHEAMOUNTLESSGRATUITY
        End Get
        Set(value As String)
            ' TT_ENTERTHEAMOUNT and its TT_ENTERTHEAMOUNT... variants are separate properties with
            ' separate keys. Editing one never raises another's notification, even though their
            ' names nest.
            If String.Equals(_TT_ENTERTHEAMOUNTLESSGRATUITY, value, StringComparison.Ordinal) Then Return
            _TT_ENTERTHEAMOUNTLESSGRATUITY = value
            SendPropertyChanged(DalneTra.Properties.TT_ENTERTHEAMOUNTLESSGRATUITY)
        End Set
    End Property
    Public Property TT_ENTERTHEAMOUNTTENDERED As String Implements IRepository.TT_ENTERTHEAMOUNTTENDERED
        Get
            Return _TT_ENTERTHEAMOUNTTENDERED
        End Get
        Set(value As String)
            If String.Equals(_TT_ENTERTHEAMOUNTTENDERED, value, StringComparison.Ordinal) Then Return
            _TT_ENTERTHEAMOUNTTENDERED = value
            SendPropertyChanged(DalneTra.Properties.TT_ENTERTHEAMOUNTTENDERED)
        End Set
    End Property
    Public Property TT_ENTERTHEAMOUNTTENDEREDIN As String Implements IRepository.TT_ENTERTHEAMOUNTTENDEREDIN
        Get
            Return _TT_ENTERTHEAMOUNTTENDEREDIN
        End Get
        Set(value As String)
            If String.Equals(_TT_ENTERTHEAMOUNTTENDEREDIN, value, StringComparison.Ordinal) Then Return
            _TT_ENTERTHEAMOUNTTENDEREDIN = value
            ' The key is TT_ENTERTHEAMOUNTTENDEREDIN, the longer of the two nested names. Passing
            ' TT_ENTERTHEAMOUNTTENDERED here by mistake would announce the wrong property.
            SendPropertyChanged(DalneTra.Properties.TT_ENTERTHEAMOUNTTENDEREDIN)
        End Set
    End Property
    Public Property TT_ENTERTHEBADGEID As String Implements IRepository.TT_ENTERTHEBADGEID
        Get
            Return _TT_ENTERTHEBADGEID
        End Get
        Set(value As String)
            If String.Equals(_TT_ENTERTHEBADGEID, value, StringComparison.Ordinal) Then Return
            _TT_ENTERTHEBADGEID = value
            SendPropertyChanged(DalneTra.Properties.TT_ENTERTHEBADGEID)
        End Set
    End Property
    Public Property TT_ENTERTHEBARTABNAME As String Implements IRepository.TT_ENTERTHEBARTABNAME
        Get
            Return _TT_ENTERTHEBARTABNAME
        End Get
        Set(value As String)
            If String.Equals(_TT_ENTERTHEBARTABNAME, value, StringComparison.Ordinal) Then Return
            _TT_ENTERTHEBARTABNAME = value
            SendPropertyChanged(DalneTra.Properties.TT_ENTERTHEBARTABNAME)
        End Set
    End Property
    Public Property TT_ENTERTHECARDNUMBER As String Implements IRepository.TT_ENTERTHECARDNUMBER
        Get
            Return _TT_ENTERTHECARDNUMBER
        End Get
        Set(value As String)
            If String.Equals(_TT_ENTERTHECARDNUMBER, value, StringComparison.Ordinal) Then Return
            _TT_ENTERTHECARDNUMBER = value
            ' The text is stored and announced unchanged. Any masking or formatting of what it
            ' shows is left to the code that reads it.
            SendPropertyChanged(DalneTra.Properties.TT_ENTERTHECARDNUMBER)
        End Set
    End Property
    Public Property TT_ENTERTHECERTIFICATEAMOUNT As String Implements IRepository.TT_ENTERTHECERTIFICATEAMOUNT
        Get
            Return _TT_ENTERTHECERTIFICATEAMOUNT
        End Get
        Set(value As String)
            If String.Equals(_TT_ENTERTHECERTIFICATEAMOUNT, value, StringComparison.Ordinal) Then Return
            _TT_ENTERTHECERTIFICATEAMOUNT = value
            SendPropertyChanged(DalneTra.Properties.TT_ENTERTHECERTIFICATEAMOUNT)
        End Set
    End Property
    Public Property TT_ENTERTHECHECKAMOUNT As String Implements IRepository.TT_ENTERTHECHECKAMOUNT
        Get
            Return _TT_ENTERTHECHECKAMOUNT
        End Get
        Set(value As String)
            If String.Equals(_TT_ENTERTHECHECKAMOUNT, value, StringComparison.Ordinal) Then Return
            _TT_ENTERTHECHECKAMOUNT = value
            ' The same compare, store and notify order applies: equal text exits early, different
            ' text is saved before listeners are told.
            SendPropertyChanged(DalneTra.Properties.TT_ENTERTHECHECKAMOUNT)
        End Set
    End Property
    Public Property TT_ENTERTHECHECKID As String Implements IRepository.TT_ENTERTHECHECKID
        Get
            Return _TT_ENTERTHECHECKID
        End Get
        Set(value As String)
            If String.Equals(_TT_ENTERTHECHECKID, value, StringComparison.Ordinal) Then Return
            _TT_ENTERTHECHECKID = value
            ' Last setter in this region. Like every other one, it passes the DalneTra.Properties
            ' key that matches its own property name, and a property added after it should keep
            ' that pairing.
            SendPropertyChanged(DalneTra.Properties.TT_ENTERTHECHECKID)
        End Set
    End Property
    #End Region

End Class
