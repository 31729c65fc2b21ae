' Holds a block of display strings on Repository as properties that also satisfy IRepository, each
' one backed by its own private field. Every setter compares the incoming text with the stored
' text using an ordinal comparison and returns early when they match, so assigning the same value
' again raises nothing. Otherwise the setter stores the value first and then calls
' NotifyPropertyChanged with the matching key from DalneTra.KnownProperties, so a listener that
' reads the property while handling the notice gets the new text. Getters hand back the field as
' it is, with no fallback, trimming or formatting. The properties share no state with each other;
' each touches only its own field and key.
Imports LormeTia
Imports Xamarin.Forms

Partial Public Class Repository

#Region "TT Text"

    ''' <summary>
    ''' Declared with Implements IRepository, so code that holds only the interface reaches this
    ''' same setter and the same change notice. The value is plain text with no validation, so
    ''' Nothing, an empty string or any length is accepted and stored.
    ''' </summary>
    Public Property TT_ITEMQUANTITYERROR As String Implements IRepository.TT_ITEMQUANTITYERROR
        Get
            ' Returns the stored field directly, so before any assignment the caller gets whatever
            ' the field was initialised to, possibly Nothing, and must handle that itself.
            Return _TT_ITEMQUANTITYERROR
        End Get
        Set(value As String)
            ' The shared String.Equals accepts Nothing on either side without throwing. Two
            ' Nothing values count as equal and stop here, but Nothing against "" counts as a
            ' change, so moving from Nothing to an empty string still raises a notice.
            If String.Equals(_TT_ITEMQUANTITYERROR, value, StringComparison.Ordinal) Then
                ' Leaving early means an unchanged value raises no event, so bound screens do not
                ' refresh needlessly, and a two-way binding that writes back the same text cannot
                ' start a loop of notices.
                Return
            End If
            ' The field is written before the notice so that a handler reading
            ' TT_ITEMQUANTITYERROR during the event already sees the new text; reversing the two
            ' steps would give it the previous value.
            _TT_ITEMQUANTITYERROR = value
            ' The key comes from DalneTra.KnownProperties and has to name this same property. If a
            ' setter is copied from a neighbour and keeps the old key, it announces the wrong text
            ' and leaves screens bound to this one showing stale wording.
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_ITEMQUANTITYERROR)
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as the property above: compare, store, then notify with this property's own
    ''' key.
    ''' </summary>
    Public Property TT_ITEMSALESREPORT As String Implements IRepository.TT_ITEMSALESREPORT
        Get
            Return _TT_ITEMSALESREPORT
        End Get
        Set(value As String)
            ' Ordinal comparison checks character codes one by one and ignores culture and case
            ' rules. For example, "Sales" followed by "sales" counts as different, so the second
            ' assignment stores and notifies, while "Sales" assigned twice stops at the early
            ' return.
            If String.Equals(_TT_ITEMSALESREPORT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_ITEMSALESREPORT = value
            ' The key passed here has to be the TT_ITEMSALESREPORT entry. Any listener filtering
            ' on that key learns of the change only through this call.
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_ITEMSALESREPORT)
        End Set
    End Property

    Public Property TT_ITEMSKUSTARTSWITH As String Implements IRepository.TT_ITEMSKUSTARTSWITH
        Get
            Return _TT_ITEMSKUSTARTSWITH
        End Get
        Set(value As String)
            ' Whitespace counts under ordinal comparison: "SKU " and "SKU" are different values,
            ' so a trailing space triggers a store and a notice. Any trimming has to happen before
            ' the value is assigned.
            If String.Equals(_TT_ITEMSKUSTARTSWITH, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_ITEMSKUSTARTSWITH = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_ITEMSKUSTARTSWITH)
        End Set
    End Property

    Public Property TT_JOBTYPE As String Implements IRepository.TT_JOBTYPE
        Get
            Return _TT_JOBTYPE
        End Get
        Set(value As String)
            ' Casing and whitespace matter here in the same way, so callers that normalise text
            ' before assigning avoid notices that bring no visible change.
            If String.Equals(_TT_JOBTYPE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_JOBTYPE = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_JOBTYPE)
        End Set
    End Property

    ''' <summary>
    ''' TT_KEYBOARD_ENTRY and TT_KEYEDENTRY below have separate fields and separate keys. Each
    ''' setter passes only its own key, so changing one says nothing about the other.
    ''' </summary>
    Public Property TT_KEYBOARD_ENTRY As String Implements IRepository.TT_KEYBOARD_ENTRY
        Get
            Return _TT_KEYBOARD_ENTRY
        End Get
        Set(value As String)
            If String.Equals(_TT_KEYBOARD_ENTRY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_KEYBOARD_ENTRY = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_KEYBOARD_ENTRY)
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from TT_KEYBOARD_ENTRY; a binding aimed at one of them will not pick up text
    ''' assigned to the other.
    ''' </summary>
    Public Property TT_KEYEDENTRY As String Implements IRepository.TT_KEYEDENTRY
        Get
            Return _TT_KEYEDENTRY
        End Get
        Set(value As String)
            If String.Equals(_TT_KEYEDENTRY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_KEYEDENTRY = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_KEYEDENTRY)
        End Set
    End Property

    Public Property TT_LANDLINE As String Implements IRepository.TT_LANDLINE
        Get
            Return _TT_LANDLINE
        End Get
        Set(value As String)
            ' A value equal to the current one ends the setter here, so the notice below is the
            ' only signal that TT_LANDLINE changed.
            If String.Equals(_TT_LANDLINE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LANDLINE = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LANDLINE)
        End Set
    End Property

    ''' <summary>
    ''' Holds whatever text the caller assigns. No parsing or length check happens in this setter.
    ''' </summary>
    Public Property TT_LASTBARCODESCANNED As String Implements IRepository.TT_LASTBARCODESCANNED
        Get
            Return _TT_LASTBARCODESCANNED
        End Get
        Set(value As String)
            If String.Equals(_TT_LASTBARCODESCANNED, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LASTBARCODESCANNED = value
            ' Raised after the field update, so TT_LASTBARCODESCANNED already returns the new text
            ' inside the handler.
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LASTBARCODESCANNED)
        End Set
    End Property

    Public Property TT_LASTENDOFDAY As String Implements IRepository.TT_LASTENDOFDAY
        Get
            Return _TT_LASTENDOFDAY
        End Get
        Set(value As String)
            If String.Equals(_TT_LASTENDOFDAY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LASTENDOFDAY = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LASTENDOFDAY)
        End Set
    End Property

    ''' <summary>
    ''' Getter and setter touch only _TT_LASTNAME. No other property in this block reads or writes
    ''' that field.
    ''' </summary>
    Public Property TT_LASTNAME As String Implements IRepository.TT_LASTNAME
        Get
            Return _TT_LASTNAME
        End Get
        Set(value As String)
            If String.Equals(_TT_LASTNAME, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LASTNAME = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LASTNAME)
        End Set
    End Property

    ''' <summary>
    ''' Same compare, store and notify sequence. The early return below is what keeps repeated
    ''' identical assignments silent.
    ''' </summary>
    Public Property TT_LASTORDER As String Implements IRepository.TT_LASTORDER
        Get
            Return _TT_LASTORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_LASTORDER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LASTORDER = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LASTORDER)
        End Set
    End Property

    ''' <summary>
    ''' TT_LASTRESET, TT_LASTUPDATED and TT_LASTUSED each keep their own field. Setting one leaves
    ''' the others and their listeners untouched.
    ''' </summary>
    Public Property TT_LASTRESET As String Implements IRepository.TT_LASTRESET
        Get
            Return _TT_LASTRESET
        End Get
        Set(value As String)
            If String.Equals(_TT_LASTRESET, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LASTRESET = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LASTRESET)
        End Set
    End Property

    Public Property TT_LASTUPDATED As String Implements IRepository.TT_LASTUPDATED
        Get
            Return _TT_LASTUPDATED
        End Get
        Set(value As String)
            If String.Equals(_TT_LASTUPDATED, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LASTUPDATED = value
            ' Uses the TT_LASTUPDATED key. Copying this block for a new property without changing
            ' the key would announce the wrong name, as the note at the top of the file warns.
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LASTUPDATED)
        End Set
    End Property

    Public Property TT_LASTUSED As String Implements IRepository.TT_LASTUSED
        Get
            Return _TT_LASTUSED
        End Get
        Set(value As String)
            If String.Equals(_TT_LASTUSED, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LASTUSED = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LASTUSED)
        End Set
    End Property

    ''' <summary>
    ''' TT_LATE and TT_Later below differ only in letter case, yet they are distinct properties with
    ''' distinct fields and keys, and both are implemented members of IRepository.
    ''' </summary>
    Public Property TT_LATE As String Implements IRepository.TT_LATE
        Get
            Return _TT_LATE
        End Get
        Set(value As String)
            If String.Equals(_TT_LATE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LATE = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LATE)
        End Set
    End Property

    ''' <summary>
    ''' The mixed-case name is matched by the mixed-case key TT_Later in the notify call. Keeping
    ''' the two in the same casing is what ties the notice to this property and not to TT_LATE.
    ''' </summary>
    Public Property TT_Later As String Implements IRepository.TT_Later
        Get
            Return _TT_Later
        End Get
        Set(value As String)
            If String.Equals(_TT_Later, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_Later = value
            ' Passes the TT_Later key, not TT_LATE. Mixing them up would refresh the wrong binding
            ' and leave this one showing old text.
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_Later)
        End Set
    End Property

    Public Property TT_LEFTONTAB As String Implements IRepository.TT_LEFTONTAB
        Get
            Return _TT_LEFTONTAB
        End Get
        Set(value As String)
            If String.Equals(_TT_LEFTONTAB, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LEFTONTAB = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LEFTONTAB)
        End Set
    End Property

    ''' <summary>
    ''' TT_LICENSE and TT_LICENSESTATUS are independent. Assigning one does not touch the other's
    ''' field or raise its notice.
    ''' </summary>
    Public Property TT_LICENSE As String Implements IRepository.TT_LICENSE
        Get
            Return _TT_LICENSE
        End Get
        Set(value As String)
            If String.Equals(_TT_LICENSE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LICENSE = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LICENSE)
        End Set
    End Property

    Public Property TT_LICENSESTATUS As String Implements IRepository.TT_LICENSESTATUS
        Get
            Return _TT_LICENSESTATUS
        End Get
        Set(value As String)
            ' The ordinal check treats "Active" and "ACTIVE" as different, so a change in case
            ' alone still reaches listeners.
            If String.Equals(_TT_LICENSESTATUS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LICENSESTATUS = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LICENSESTATUS)
        End Set
    End Property

    Public Property TT_LIGHTBACKGROUND As String Implements IRepository.TT_LIGHTBACKGROUND
        Get
            Return _TT_LIGHTBACKGROUND
        End Get
        Set(value As String)
            If String.Equals(_TT_LIGHTBACKGROUND, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LIGHTBACKGROUND = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LIGHTBACKGROUND)
        End Set
    End Property

    ''' <summary>
    ''' Although the name suggests a limit, the property is a String and the setter does no numeric
    ''' parsing, so any text, including non-numeric text, is stored as is.
    ''' </summary>
    Public Property TT_LIMIT As String Implements IRepository.TT_LIMIT
        Get
            Return _TT_LIMIT
        End Get
        Set(value As String)
            If String.Equals(_TT_LIMIT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LIMIT = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LIMIT)
        End Set
    End Property

    ''' <summary>
    ''' The singular TT_LINEITEMDISCOUNT and the plural TT_LINEITEMDISCOUNTS below are separate
    ''' members with separate keys. Updating one does not refresh screens bound to the other.
    ''' </summary>
    Public Property TT_LINEITEMDISCOUNT As String Implements IRepository.TT_LINEITEMDISCOUNT
        Get
            Return _TT_LINEITEMDISCOUNT
        End Get
        Set(value As String)
            If String.Equals(_TT_LINEITEMDISCOUNT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LINEITEMDISCOUNT = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LINEITEMDISCOUNT)
        End Set
    End Property

    Public Property TT_LINEITEMDISCOUNTS As String Implements IRepository.TT_LINEITEMDISCOUNTS
        Get
            Return _TT_LINEITEMDISCOUNTS
        End Get
        Set(value As String)
            If String.Equals(_TT_LINEITEMDISCOUNTS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LINEITEMDISCOUNTS = value
            ' Uses the plural key to match the plural property.
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LINEITEMDISCOUNTS)
        End Set
    End Property

    Public Property TT_LOCATE As String Implements IRepository.TT_LOCATE
        Get
            Return _TT_LOCATE
        End Get
        Set(value As String)
            If String.Equals(_TT_LOCATE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LOCATE = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LOCATE)
        End Set
    End Property

    ''' <summary>
    ''' Getter returns _TT_LOCATIONNAME unchanged, so an empty string set here reaches the screen as
    ''' an empty string.
    ''' </summary>
    Public Property TT_LOCATIONNAME As String Implements IRepository.TT_LOCATIONNAME
        Get
            Return _TT_LOCATIONNAME
        End Get
        Set(value As String)
            If String.Equals(_TT_LOCATIONNAME, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LOCATIONNAME = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LOCATIONNAME)
        End Set
    End Property

    Public Property TT_LOG As String Implements IRepository.TT_LOG
        Get
            Return _TT_LOG
        End Get
        Set(value As String)
            If String.Equals(_TT_LOG, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LOG = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LOG)
        End Set
    End Property

    ''' <summary>
    ''' TT_LOGIN, TT_LOGINID, TT_LOGOUT and TT_LOGOUTCONFIRMATION are four independent properties,
    ''' each with its own field and key.
    ''' </summary>
    Public Property TT_LOGIN As String Implements IRepository.TT_LOGIN
        Get
            Return _TT_LOGIN
        End Get
        Set(value As String)
            If String.Equals(_TT_LOGIN, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LOGIN = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LOGIN)
        End Set
    End Property

    Public Property TT_LOGINID As String Implements IRepository.TT_LOGINID
        Get
            Return _TT_LOGINID
        End Get
        Set(value As String)
            If String.Equals(_TT_LOGINID, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LOGINID = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LOGINID)
        End Set
    End Property

    Public Property TT_LOGOUT As String Implements IRepository.TT_LOGOUT
        Get
            Return _TT_LOGOUT
        End Get
        Set(value As String)
            If String.Equals(_TT_LOGOUT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LOGOUT = value
            ' Raised only when the stored text actually changed, as decided by the ordinal check
            ' above.
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LOGOUT)
        End Set
    End Property

    Public Property TT_LOGOUTCONFIRMATION As String Implements IRepository.TT_LOGOUTCONFIRMATION
        Get
            Return _TT_LOGOUTCONFIRMATION
        End Get
        Set(value As String)
            If String.Equals(_TT_LOGOUTCONFIRMATION, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LOGOUTCONFIRMATION = value
            ' The key matches TT_LOGOUTCONFIRMATION exactly. A near neighbour such as TT_LOGOUT
            ' would compile just as well, which is why the key needs checking by eye.
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LOGOUTCONFIRMATION)
        End Set
    End Property

    Public Property TT_LOOKUP As String Implements IRepository.TT_LOOKUP
        Get
            Return _TT_LOOKUP
        End Get
        Set(value As String)
            If String.Equals(_TT_LOOKUP, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LOOKUP = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LOOKUP)
        End Set
    End Property

    ''' <summary>
    ''' TT_LOWINVENTORYACTUAL and TT_LOWINVENTORYESTIMATE hold separate strings, and the setter
    ''' applies no rule linking the two.
    ''' </summary>
    Public Property TT_LOWINVENTORYACTUAL As String Implements IRepository.TT_LOWINVENTORYACTUAL
        Get
            Return _TT_LOWINVENTORYACTUAL
        End Get
        Set(value As String)
            If String.Equals(_TT_LOWINVENTORYACTUAL, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LOWINVENTORYACTUAL = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LOWINVENTORYACTUAL)
        End Set
    End Property

    Public Property TT_LOWINVENTORYESTIMATE As String Implements IRepository.TT_LOWINVENTORYESTIMATE
        Get
            Return _TT_LOWINVENTORYESTIMATE
        End Get
        Set(value As String)
            If String.Equals(_TT_LOWINVENTORYESTIMATE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LOWINVENTORYESTIMATE = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LOWINVENTORYESTIMATE)
        End Set
    End Property

    ''' <summary>
    ''' TT_LOYALTY, TT_LOYALTYCARD, TT_LOYALTYCARDOUTOFFUNDS and TT_LOYALTYCARDSUMMARY follow the
    ''' same pattern, and none of them reads another's field.
    ''' </summary>
    Public Property TT_LOYALTY As String Implements IRepository.TT_LOYALTY
        Get
            Return _TT_LOYALTY
        End Get
        Set(value As String)
            If String.Equals(_TT_LOYALTY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LOYALTY = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LOYALTY)
        End Set
    End Property

    Public Property TT_LOYALTYCARD As String Implements IRepository.TT_LOYALTYCARD
        Get
            Return _TT_LOYALTYCARD
        End Get
        Set(value As String)
            If String.Equals(_TT_LOYALTYCARD, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LOYALTYCARD = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LOYALTYCARD)
        End Set
    End Property

    Public Property TT_LOYALTYCARDOUTOFFUNDS As String Implements IRepository.TT_LOYALTYCARDOUTOFFUNDS
        Get
            Return _TT_LOYALTYCARDOUTOFFUNDS
        End Get
        Set(value As String)
            If String.Equals(_TT_LOYALTYCARDOUTOFFUNDS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LOYALTYCARDOUTOFFUNDS = value
            ' After the early-return check, store first and then notify, so the handler observes
            ' the new wording.
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LOYALTYCARDOUTOFFUNDS)
        End Set
    End Property

    Public Property TT_LOYALTYCARDSUMMARY As String Implements IRepository.TT_LOYALTYCARDSUMMARY
        Get
            Return _TT_LOYALTYCARDSUMMARY
        End Get
        Set(value As String)
            If String.Equals(_TT_LOYALTYCARDSUMMARY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_LOYALTYCARDSUMMARY = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_LOYALTYCARDSUMMARY)
        End Set
    End Property

    Public Property TT_MANAGER As String Implements IRepository.TT_MANAGER
        Get
            Return _TT_MANAGER
        End Get
        Set(value As String)
            If String.Equals(_TT_MANAGER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MANAGER = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MANAGER)
        End Set
    End Property

    ''' <summary>
    ''' Setting this to its current value, for example when reapplying a loaded text set, produces
    ''' no notice because of the early return.
    ''' </summary>
    Public Property TT_MANAGETABLES As String Implements IRepository.TT_MANAGETABLES
        Get
            Return _TT_MANAGETABLES
        End Get
        Set(value As String)
            If String.Equals(_TT_MANAGETABLES, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MANAGETABLES = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MANAGETABLES)
        End Set
    End Property

    ''' <summary>
    ''' TT_MANDATORYGRATUITIES and TT_MANDATORYTIPS are separate strings, and assigning one leaves
    ''' the other as it was.
    ''' </summary>
    Public Property TT_MANDATORYGRATUITIES As String Implements IRepository.TT_MANDATORYGRATUITIES
        Get
            Return _TT_MANDATORYGRATUITIES
        End Get
        Set(value As String)
            If String.Equals(_TT_MANDATORYGRATUITIES, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MANDATORYGRATUITIES = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MANDATORYGRATUITIES)
        End Set
    End Property

    ''' <summary>
    ''' The Nothing handling of String.Equals applies here too. Resetting to Nothing when the field
    ''' already holds Nothing returns early without a notice.
    ''' </summary>
    Public Property TT_MANDATORYMODIFIERNOTSELECTED As String Implements IRepository.TT_MANDATORYMODIFIERNOTSELECTED
        Get
            Return _TT_MANDATORYMODIFIERNOTSELECTED
        End Get
        Set(value As String)
            If String.Equals(_TT_MANDATORYMODIFIERNOTSELECTED, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MANDATORYMODIFIERNOTSELECTED = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MANDATORYMODIFIERNOTSELECTED)
        End Set
    End Property

    Public Property TT_MANDATORYTIPS As String Implements IRepository.TT_MANDATORYTIPS
        Get
            Return _TT_MANDATORYTIPS
        End Get
        Set(value As String)
            If String.Equals(_TT_MANDATORYTIPS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MANDATORYTIPS = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MANDATORYTIPS)
        End Set
    End Property

    ''' <summary>
    ''' TT_MANUALCARDENTRY, TT_MANUALCREDITCARDENTRY, TT_MANUALENTRY and TT_MANUALWEIGHTENTRY are
    ''' four distinct members. A screen bound to one refreshes only when that one's setter runs with
    ''' new text.
    ''' </summary>
    Public Property TT_MANUALCARDENTRY As String Implements IRepository.TT_MANUALCARDENTRY
        Get
            Return _TT_MANUALCARDENTRY
        End Get
        Set(value As String)
            If String.Equals(_TT_MANUALCARDENTRY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MANUALCARDENTRY = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MANUALCARDENTRY)
        End Set
    End Property

    Public Property TT_MANUALCREDITCARDENTRY As String Implements IRepository.TT_MANUALCREDITCARDENTRY
        Get
            Return _TT_MANUALCREDITCARDENTRY
        End Get
        Set(value As String)
            If String.Equals(_TT_MANUALCREDITCARDENTRY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MANUALCREDITCARDENTRY = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MANUALCREDITCARDENTRY)
        End Set
    End Property

    Public Property TT_MANUALENTRY As String Implements IRepository.TT_MANUALENTRY
        Get
            Return _TT_MANUALENTRY
        End Get
        Set(value As String)
            If String.Equals(_TT_MANUALENTRY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MANUALENTRY = value
            ' Key for TT_MANUALENTRY. The longer names around it share its prefix, so a wrong
            ' choice here would still compile.
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MANUALENTRY)
        End Set
    End Property

    Public Property TT_MANUALWEIGHTENTRY As String Implements IRepository.TT_MANUALWEIGHTENTRY
        Get
            Return _TT_MANUALWEIGHTENTRY
        End Get
        Set(value As String)
            If String.Equals(_TT_MANUALWEIGHTENTRY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MANUALWEIGHTENTRY = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MANUALWEIGHTENTRY)
        End Set
    End Property

    Public Property TT_MAP As String Implements IRepository.TT_MAP
        Get
            Return _TT_MAP
        End Get
        Set(value As String)
            If String.Equals(_TT_MAP, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MAP = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MAP)
        End Set
    End Property

    ''' <summary>
    ''' Stored as text with no conversion. Whatever number it may show is not checked or parsed in
    ''' this setter.
    ''' </summary>
    Public Property TT_MAXIMUMAMOUNT As String Implements IRepository.TT_MAXIMUMAMOUNT
        Get
            Return _TT_MAXIMUMAMOUNT
        End Get
        Set(value As String)
            If String.Equals(_TT_MAXIMUMAMOUNT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MAXIMUMAMOUNT = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MAXIMUMAMOUNT)
        End Set
    End Property

    ''' <summary>
    ''' TT_MENUITEMCOUNTERS and TT_MENUITEMCOUNTERSDESCRIPTION below are independent, and changing
    ''' the description raises only its own key.
    ''' </summary>
    Public Property TT_MENUITEMCOUNTERS As String Implements IRepository.TT_MENUITEMCOUNTERS
        Get
            Return _TT_MENUITEMCOUNTERS
        End Get
        Set(value As String)
            If String.Equals(_TT_MENUITEMCOUNTERS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MENUITEMCOUNTERS = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MENUITEMCOUNTERS)
        End Set
    End Property

    Public Property TT_MENUITEMCOUNTERSDESCRIPTION As String Implements IRepository.TT_MENUITEMCOUNTERSDESCRIPTION
        Get
            Return _TT_MENUITEMCOUNTERSDESCRIPTION
        End Get
        Set(value As String)
            If String.Equals(_TT_MENUITEMCOUNTERSDESCRIPTION, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MENUITEMCOUNTERSDESCRIPTION = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MENUITEMCOUNTERSDESCRIPTION)
        End Set
    End Property

    ''' <summary>
    ''' TT_MESSAGE and TT_MESSAGES differ by one letter but have separate fields and keys, so
    ''' assignments to one never show through the other.
    ''' </summary>
    Public Property TT_MESSAGE As String Implements IRepository.TT_MESSAGE
        Get
            Return _TT_MESSAGE
        End Get
        Set(value As String)
            If String.Equals(_TT_MESSAGE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MESSAGE = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MESSAGE)
        End Set
    End Property

    Public Property TT_MESSAGES As String Implements IRepository.TT_MESSAGES
        Get
            Return _TT_MESSAGES
        End Get
        Set(value As String)
            If String.Equals(_TT_MESSAGES, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MESSAGES = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MESSAGES)
        End Set
    End Property

    ''' <summary>
    ''' The properties from here to TT_MINIMUMTIPSDECLARATION are Strings. Values such as a minimum
    ''' age or phone length are held as text, and no range or numeric check happens in these
    ''' setters.
    ''' </summary>
    Public Property TT_MINIMUMAGEREQUIRED As String Implements IRepository.TT_MINIMUMAGEREQUIRED
        Get
            Return _TT_MINIMUMAGEREQUIRED
        End Get
        Set(value As String)
            If String.Equals(_TT_MINIMUMAGEREQUIRED, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MINIMUMAGEREQUIRED = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MINIMUMAGEREQUIRED)
        End Set
    End Property

    Public Property TT_MINIMUMCASHTIPSDECLARATION As String Implements IRepository.TT_MINIMUMCASHTIPSDECLARATION
        Get
            Return _TT_MINIMUMCASHTIPSDECLARATION
        End Get
        Set(value As String)
            If String.Equals(_TT_MINIMUMCASHTIPSDECLARATION, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MINIMUMCASHTIPSDECLARATION = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MINIMUMCASHTIPSDECLARATION)
        End Set
    End Property

    Public Property TT_MINIMUMGUESTS As String Implements IRepository.TT_MINIMUMGUESTS
        Get
            Return _TT_MINIMUMGUESTS
        End Get
        Set(value As String)
            If String.Equals(_TT_MINIMUMGUESTS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MINIMUMGUESTS = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MINIMUMGUESTS)
        End Set
    End Property

    ''' <summary>
    ''' An assignment of "10" and then "010" counts as a change under ordinal comparison, even
    ''' though both read as the same number, so the field updates and a notice goes out.
    ''' </summary>
    Public Property TT_MINIMUMPHONENUMBERLENGTH As String Implements IRepository.TT_MINIMUMPHONENUMBERLENGTH
        Get
            Return _TT_MINIMUMPHONENUMBERLENGTH
        End Get
        Set(value As String)
            If String.Equals(_TT_MINIMUMPHONENUMBERLENGTH, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MINIMUMPHONENUMBERLENGTH = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MINIMUMPHONENUMBERLENGTH)
        End Set
    End Property

    Public Property TT_MINIMUMTIPSDECLARATION As String Implements IRepository.TT_MINIMUMTIPSDECLARATION
        Get
            Return _TT_MINIMUMTIPSDECLARATION
        End Get
        Set(value As String)
            If String.Equals(_TT_MINIMUMTIPSDECLARATION, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MINIMUMTIPSDECLARATION = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MINIMUMTIPSDECLARATION)
        End Set
    End Property

    Public Property TT_MINIREPORTS As String Implements IRepository.TT_MINIREPORTS
        Get
            Return _TT_MINIREPORTS
        End Get
        Set(value As String)
            If String.Equals(_TT_MINIREPORTS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MINIREPORTS = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MINIREPORTS)
        End Set
    End Property

    ''' <summary>
    ''' Same compare, store and notify sequence as the rest of the region.
    ''' </summary>
    Public Property TT_MINUTES As String Implements IRepository.TT_MINUTES
        Get
            Return _TT_MINUTES
        End Get
        Set(value As String)
            If String.Equals(_TT_MINUTES, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MINUTES = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MINUTES)
        End Set
    End Property

    ''' <summary>
    ''' TT_MISC, TT_MISCITEM and TT_MISCMODIFIER close the block. Each is separate and notifies
    ''' under its own key.
    ''' </summary>
    Public Property TT_MISC As String Implements IRepository.TT_MISC
        Get
            Return _TT_MISC
        End Get
        Set(value As String)
            If String.Equals(_TT_MISC, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MISC = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MISC)
        End Set
    End Property

    Public Property TT_MISCITEM As String Implements IRepository.TT_MISCITEM
        Get
            Return _TT_MISCITEM
        End Get
        Set(value As String)
            If String.Equals(_TT_MISCITEM, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MISCITEM = value
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MISCITEM)
        End Set
    End Property

    ''' <summary>
    ''' Follows the same pattern as every property above, so a new entry added after it should copy
    ''' this shape and change both the field and the KnownProperties key together.
    ''' </summary>
    Public Property TT_MISCMODIFIER As String Implements IRepository.TT_MISCMODIFIER
        Get
            Return _TT_MISCMODIFIER
        End Get
        Set(value As String)
            If String.Equals(_TT_MISCMODIFIER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MISCMODIFIER = value
            ' Last notice in the region. It runs only after _TT_MISCMODIFIER holds the new value,
            ' so handlers read consistent text.
            NotifyPropertyChanged(DalneTra.KnownProperties.TT_MISCMODIFIER)
        End Set
    End Property

#End Region

End Class
