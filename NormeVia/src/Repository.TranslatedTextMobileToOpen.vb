' Holds a run of translated text values on Repository, each one a String property that also
' fulfils the matching IRepository member. Each property owns one private field. Its setter
' compares the incoming text with that field ordinally, stores it only when the two differ, and
' then passes its own name to OnPropertyChanged. The properties share no storage with one another,
' and their only common path is that single notification call, so listeners tell them apart by the
' name string alone. Callers may assign them in any order, and each assignment is judged only
' against that property's current value.
Partial Public Class Repository

#Region "Translation"
    ''' <summary>
    ''' Every caption property below follows the same shape: store the value only on a real change,
    ''' then raise a change notification that names this property. A new caption should copy this
    ''' shape exactly, because a setter that skips the notification leaves bound screens showing the
    ''' old text.
    ''' </summary>
    Public Property TT_MOBILEDEVICES As String Implements IRepository.TT_MOBILEDEVICES
        Get
            ' The getter returns the field exactly as stored, with no fallback text and no
            ' trimming. Whatever the last accepted assignment left there, including Nothing or an
            ' empty string, is what a reader gets.
            Return _TT_MOBILEDEVICES
        End Get
        Set(value As String)
            ' Ordinal comparison is case-sensitive and ignores culture, so "Ok" replacing "OK"
            ' counts as a change and notifies, while an identical string does not. Two Nothing
            ' values compare equal, but Nothing and an empty string do not, so setting a caption
            ' from Nothing to "" still raises the event.
            If String.Equals(_TT_MOBILEDEVICES, value, StringComparison.Ordinal) Then
                ' Leaving here on an equal value stops the event from firing again when the same
                ' translation set is reapplied. It also stops a two-way binding that writes back
                ' the same text from looping through notifications.
                Return
            Else
                ' The field is written before the notification so that any handler reading
                ' TT_MOBILEDEVICES during the event already gets the new value. Swapping these two
                ' lines would hand listeners the stale caption.
                _TT_MOBILEDEVICES = value
                ' NameOf yields the literal "TT_MOBILEDEVICES" at compile time, so renaming the
                ' property renames the event argument too. A hand-typed string would drift, and
                ' the binding would stop refreshing without any error.
                OnPropertyChanged(NameOf(TT_MOBILEDEVICES))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Because of the Implements clause, code that holds an IRepository reference and code that
    ''' holds a Repository both reach this same setter. The equality check and the notification
    ''' therefore run the same way for both kinds of caller.
    ''' </summary>
    Public Property TT_MOBILEPHONE As String Implements IRepository.TT_MOBILEPHONE
        Get
            Return _TT_MOBILEPHONE
        End Get
        Set(value As String)
            ' Traced example: with "Mobile" stored, assigning "Mobile" again leaves at once with
            ' no event. Assigning "Mobile " with a trailing space fails the ordinal match, so the
            ' field takes the padded text and TT_MOBILEPHONE is announced.
            If String.Equals(_TT_MOBILEPHONE, value, StringComparison.Ordinal) Then
                ' Leaving here touches neither the field nor the listeners, so a repeated
                ' assignment costs only the comparison.
                Return
            Else
                _TT_MOBILEPHONE = value
                ' If a handler throws inside OnPropertyChanged, the exception leaves this setter
                ' after the field has already been written. The new text stays stored even though
                ' some listeners may never have seen it.
                OnPropertyChanged(NameOf(TT_MOBILEPHONE))
            End If
        End Set
    End Property
    Public Property TT_MODERATE As String Implements IRepository.TT_MODERATE
        Get
            Return _TT_MODERATE
        End Get
        Set(value As String)
            ' Ordinal comparison does not normalize Unicode. An accented letter typed as one
            ' character and the same letter built from a base letter plus a combining accent count
            ' as different, so the field is replaced and an event fires even though both display
            ' alike.
            If String.Equals(_TT_MODERATE, value, StringComparison.Ordinal) Then
                Return
            Else
                ' The setter applies no trimming, length check or format check, so text of any
                ' length or shape is kept as given.
                _TT_MODERATE = value
                OnPropertyChanged(NameOf(TT_MODERATE))
            End If
        End Set
    End Property
    ''' <summary>
    ''' The compare, store, notify order makes TT_MODIFIER cheap to assign repeatedly from a refresh
    ''' pass, because unchanged text produces no events.
    ''' </summary>
    Public Property TT_MODIFIER As String Implements IRepository.TT_MODIFIER
        Get
            Return _TT_MODIFIER
        End Get
        Set(value As String)
            ' The current culture never affects this check. The same two strings give the same
            ' answer here under any culture setting.
            If String.Equals(_TT_MODIFIER, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_MODIFIER = value
                ' The event carries only the property name, not the old or new text. A listener
                ' that needs the value must read TT_MODIFIER back through the getter.
                OnPropertyChanged(NameOf(TT_MODIFIER))
            End If
        End Set
    End Property
    ''' <summary>
    ''' NameOf keeps the declared casing, so this property's notification carries "TT_My" in mixed
    ''' case, unlike the upper-case names around it.
    ''' </summary>
    Public Property TT_My As String Implements IRepository.TT_My
        Get
            Return _TT_My
        End Get
        Set(value As String)
            ' The comparison is case-sensitive here just as in the upper-case properties, so
            ' assigning "my" over "My" replaces the field and notifies.
            If String.Equals(_TT_My, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_My = value
                ' A listener matching on the name must look for "TT_My" exactly. A case-sensitive
                ' test against "TT_MY" would never match this event.
                OnPropertyChanged(NameOf(TT_My))
            End If
        End Set
    End Property
    Public Property TT_MYORDERS As String Implements IRepository.TT_MYORDERS
        Get
            Return _TT_MYORDERS
        End Get
        Set(value As String)
            ' A handler that assigns TT_MYORDERS again during its own notification re-enters this
            ' setter. With the same text it leaves at this check, so the nesting stops after one
            ' level.
            If String.Equals(_TT_MYORDERS, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_MYORDERS = value
                ' Only listeners that react to "TT_MYORDERS" are affected. The other properties'
                ' fields and values stay as they were.
                OnPropertyChanged(NameOf(TT_MYORDERS))
            End If
        End Set
    End Property
    Public Property TT_NAME As String Implements IRepository.TT_NAME
        Get
            Return _TT_NAME
        End Get
        Set(value As String)
            ' Leading and trailing spaces take part in the comparison, so "Name" and " Name" count
            ' as different values.
            If String.Equals(_TT_NAME, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NAME = value
                ' One notification is raised for each accepted change. Assigning three different
                ' values in a row raises three events, each naming TT_NAME.
                OnPropertyChanged(NameOf(TT_NAME))
            End If
        End Set
    End Property
    ''' <summary>
    ''' The underscore inside TT_NAME_CONTAINS belongs to the name, and the event argument carries
    ''' it exactly as declared.
    ''' </summary>
    Public Property TT_NAME_CONTAINS As String Implements IRepository.TT_NAME_CONTAINS
        Get
            Return _TT_NAME_CONTAINS
        End Get
        Set(value As String)
            If String.Equals(_TT_NAME_CONTAINS, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NAME_CONTAINS = value
                ' NameOf follows a rename of the property, but the IRepository member named in the
                ' Implements clause keeps its own name. After such a rename, listeners keyed on
                ' the interface member's name would stop matching this event.
                OnPropertyChanged(NameOf(TT_NAME_CONTAINS))
            End If
        End Set
    End Property
    ''' <summary>
    ''' TT_NAMEORADDRESS is a single text value. Its setter does not combine it with TT_NAME or with
    ''' any other property, and changing TT_NAME leaves it alone.
    ''' </summary>
    Public Property TT_NAMEORADDRESS As String Implements IRepository.TT_NAMEORADDRESS
        Get
            Return _TT_NAMEORADDRESS
        End Get
        Set(value As String)
            ' Example: with "Name or address" stored, assigning "Name or Address" changes one
            ' capital letter. The ordinal check sees a difference, so the field is replaced and
            ' the event fires once.
            If String.Equals(_TT_NAMEORADDRESS, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NAMEORADDRESS = value
                OnPropertyChanged(NameOf(TT_NAMEORADDRESS))
            End If
        End Set
    End Property
    Public Property TT_NEVER As String Implements IRepository.TT_NEVER
        Get
            Return _TT_NEVER
        End Get
        Set(value As String)
            ' An empty string assigned over an empty string matches here and returns. Only a real
            ' difference in characters, or Nothing against text, gets past this check.
            If String.Equals(_TT_NEVER, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEVER = value
                OnPropertyChanged(NameOf(TT_NEVER))
            End If
        End Set
    End Property
    ''' <summary>
    ''' TT_NEW and the TT_NEW... captions after it are separate properties with separate fields.
    ''' Changing this one raises no event for TT_NEWADDRESS, TT_NEWORDER or any other.
    ''' </summary>
    Public Property TT_NEW As String Implements IRepository.TT_NEW
        Get
            Return _TT_NEW
        End Get
        Set(value As String)
            If String.Equals(_TT_NEW, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEW = value
                ' The event argument is exactly "TT_NEW". A listener that filters with a prefix
                ' test on "TT_NEW" would also catch TT_NEWADDRESS and the longer names after it,
                ' so it must compare the whole name to react to this one only.
                OnPropertyChanged(NameOf(TT_NEW))
            End If
        End Set
    End Property
    Public Property TT_NEWADDRESS As String Implements IRepository.TT_NEWADDRESS
        Get
            Return _TT_NEWADDRESS
        End Get
        Set(value As String)
            ' Setting TT_NEWADDRESS to the value it already holds, for example while reapplying a
            ' whole translation set, returns here and leaves its listeners quiet.
            If String.Equals(_TT_NEWADDRESS, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEWADDRESS = value
                OnPropertyChanged(NameOf(TT_NEWADDRESS))
            End If
        End Set
    End Property
    Public Property TT_NEWADDRESSCONFIRM As String Implements IRepository.TT_NEWADDRESSCONFIRM
        Get
            Return _TT_NEWADDRESSCONFIRM
        End Get
        Set(value As String)
            ' The check compares only TT_NEWADDRESSCONFIRM's own field. Matching text in
            ' TT_NEWADDRESS has no bearing on whether this property changes.
            If String.Equals(_TT_NEWADDRESSCONFIRM, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEWADDRESSCONFIRM = value
                ' A handler that reads TT_NEWADDRESSCONFIRM here receives the text just stored. A
                ' handler that reads another property sees whatever that property last stored.
                OnPropertyChanged(NameOf(TT_NEWADDRESSCONFIRM))
            End If
        End Set
    End Property
    Public Property TT_NEWCUSTOMER As String Implements IRepository.TT_NEWCUSTOMER
        Get
            Return _TT_NEWCUSTOMER
        End Get
        Set(value As String)
            ' Two different string objects with the same characters compare equal under ordinal
            ' comparison. A freshly built copy of the current text is therefore treated as no
            ' change.
            If String.Equals(_TT_NEWCUSTOMER, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEWCUSTOMER = value
                ' Assigning Nothing after real text passes the check, stores Nothing and announces
                ' TT_NEWCUSTOMER. Listeners then read Nothing from the getter.
                OnPropertyChanged(NameOf(TT_NEWCUSTOMER))
            End If
        End Set
    End Property
    Public Property TT_NEWCUSTOMERLOCATION As String Implements IRepository.TT_NEWCUSTOMERLOCATION
        Get
            Return _TT_NEWCUSTOMERLOCATION
        End Get
        Set(value As String)
            ' Worked case: "New location" stored and "New location" assigned from another source,
            ' so the check returns. "New Location" differs in one letter, so the setter falls
            ' through to the store.
            If String.Equals(_TT_NEWCUSTOMERLOCATION, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEWCUSTOMERLOCATION = value
                ' The name is passed as a String, so a listener that watches every property
                ' receives this one alongside all the others and must filter by name.
                OnPropertyChanged(NameOf(TT_NEWCUSTOMERLOCATION))
            End If
        End Set
    End Property
    Public Property TT_NEWDELIVERY As String Implements IRepository.TT_NEWDELIVERY
        Get
            Return _TT_NEWDELIVERY
        End Get
        Set(value As String)
            ' Line breaks and tabs in the value are compared like any other character, so text
            ' that differs only in a trailing newline still counts as a change.
            If String.Equals(_TT_NEWDELIVERY, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEWDELIVERY = value
                ' The setter has no validation step, so the notification follows every accepted
                ' value, including an empty one.
                OnPropertyChanged(NameOf(TT_NEWDELIVERY))
            End If
        End Set
    End Property
    Public Property TT_NEWITEM As String Implements IRepository.TT_NEWITEM
        Get
            Return _TT_NEWITEM
        End Get
        Set(value As String)
            ' The equality test runs before any write, so an assignment that matches the current
            ' value never touches _TT_NEWITEM.
            If String.Equals(_TT_NEWITEM, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEWITEM = value
                ' After this call, the stored text and the announced name both belong to
                ' TT_NEWITEM only.
                OnPropertyChanged(NameOf(TT_NEWITEM))
            End If
        End Set
    End Property
    Public Property TT_NEWMESSAGE As String Implements IRepository.TT_NEWMESSAGE
        Get
            Return _TT_NEWMESSAGE
        End Get
        Set(value As String)
            ' When the field is Nothing and value is an empty string, String.Equals returns False,
            ' so the empty string is stored and TT_NEWMESSAGE is announced.
            If String.Equals(_TT_NEWMESSAGE, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEWMESSAGE = value
                OnPropertyChanged(NameOf(TT_NEWMESSAGE))
            End If
        End Set
    End Property
    Public Property TT_NEWORDER As String Implements IRepository.TT_NEWORDER
        Get
            Return _TT_NEWORDER
        End Get
        Set(value As String)
            ' Repeated identical assignments return at this check on every call, so listeners see
            ' at most one event per distinct value.
            If String.Equals(_TT_NEWORDER, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEWORDER = value
                ' Write and notify happen in sequence with no other step between them, so
                ' listeners observe exactly the assigned text.
                OnPropertyChanged(NameOf(TT_NEWORDER))
            End If
        End Set
    End Property
    Public Property TT_NEWORDERASSIGNLOYALTYCARD As String Implements IRepository.TT_NEWORDERASSIGNLOYALTYCARD
        Get
            Return _TT_NEWORDERASSIGNLOYALTYCARD
        End Get
        Set(value As String)
            ' However long the name, the compare, store, notify shape is the same. Only the field
            ' and the NameOf argument identify which value is involved.
            If String.Equals(_TT_NEWORDERASSIGNLOYALTYCARD, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEWORDERASSIGNLOYALTYCARD = value
                ' The event argument is the full "TT_NEWORDERASSIGNLOYALTYCARD". Listeners that
                ' shorten or truncate names before comparing would lose the match.
                OnPropertyChanged(NameOf(TT_NEWORDERASSIGNLOYALTYCARD))
            End If
        End Set
    End Property
    ''' <summary>
    ''' TT_NEWORDERBUTTONS and TT_NEWORDERBUTTONSBACKGROUND are also independent, so setting one
    ''' leaves the other's field and listeners untouched.
    ''' </summary>
    Public Property TT_NEWORDERBUTTONS As String Implements IRepository.TT_NEWORDERBUTTONS
        Get
            Return _TT_NEWORDERBUTTONS
        End Get
        Set(value As String)
            ' TT_NEWORDERBUTTONS compares only with its own field. Assigning matching text to
            ' TT_NEWORDERBUTTONSBACKGROUND does not make this check return.
            If String.Equals(_TT_NEWORDERBUTTONS, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEWORDERBUTTONS = value
                OnPropertyChanged(NameOf(TT_NEWORDERBUTTONS))
            End If
        End Set
    End Property
    Public Property TT_NEWORDERBUTTONSBACKGROUND As String Implements IRepository.TT_NEWORDERBUTTONSBACKGROUND
        Get
            Return _TT_NEWORDERBUTTONSBACKGROUND
        End Get
        Set(value As String)
            If String.Equals(_TT_NEWORDERBUTTONSBACKGROUND, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEWORDERBUTTONSBACKGROUND = value
                ' A listener that filters by prefix on "TT_NEWORDERBUTTONS" receives this event
                ' too, because "TT_NEWORDERBUTTONSBACKGROUND" starts with it. Whole-name
                ' comparison keeps the two apart.
                OnPropertyChanged(NameOf(TT_NEWORDERBUTTONSBACKGROUND))
            End If
        End Set
    End Property
    Public Property TT_NEWQUANTITY As String Implements IRepository.TT_NEWQUANTITY
        Get
            Return _TT_NEWQUANTITY
        End Get
        Set(value As String)
            ' The value is kept as text and never parsed as a number, so "1" and "01" are
            ' different strings and swapping one for the other raises an event.
            If String.Equals(_TT_NEWQUANTITY, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEWQUANTITY = value
                OnPropertyChanged(NameOf(TT_NEWQUANTITY))
            End If
        End Set
    End Property
    Public Property TT_NEWRESERVATION As String Implements IRepository.TT_NEWRESERVATION
        Get
            Return _TT_NEWRESERVATION
        End Get
        Set(value As String)
            ' Characters that look alike but have different code points, such as a non-breaking
            ' space in place of a normal one, fail the ordinal match and count as a change.
            If String.Equals(_TT_NEWRESERVATION, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEWRESERVATION = value
                OnPropertyChanged(NameOf(TT_NEWRESERVATION))
            End If
        End Set
    End Property
    Public Property TT_NEWWAITINGLISTENTRY As String Implements IRepository.TT_NEWWAITINGLISTENTRY
        Get
            Return _TT_NEWWAITINGLISTENTRY
        End Get
        Set(value As String)
            ' An assignment that matches the current value leaves here at once, whether it comes
            ' through Repository or through IRepository.
            If String.Equals(_TT_NEWWAITINGLISTENTRY, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEWWAITINGLISTENTRY = value
                ' Each property raises only its own name, so a change to TT_NEWWAITINGLISTENTRY
                ' never triggers refreshes meant for TT_NEWRESERVATION or TT_NEWORDER.
                OnPropertyChanged(NameOf(TT_NEWWAITINGLISTENTRY))
            End If
        End Set
    End Property
    Public Property TT_NEXT As String Implements IRepository.TT_NEXT
        Get
            Return _TT_NEXT
        End Get
        Set(value As String)
            ' For the short text "Next", one changed letter, such as "next", is enough to pass the
            ' check and replace the field.
            If String.Equals(_TT_NEXT, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NEXT = value
                OnPropertyChanged(NameOf(TT_NEXT))
            End If
        End Set
    End Property
    ''' <summary>
    ''' For example, assigning "no" while "No" is stored replaces the field and notifies, since
    ''' ordinal comparison sees different characters.
    ''' </summary>
    Public Property TT_NO As String Implements IRepository.TT_NO
        Get
            Return _TT_NO
        End Get
        Set(value As String)
            ' Culture-specific case rules play no part in this check. Two strings that a culture
            ' would fold to the same letters still compare as different here.
            If String.Equals(_TT_NO, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NO = value
                OnPropertyChanged(NameOf(TT_NO))
            End If
        End Set
    End Property
    Public Property TT_NOBALANCEDUE As String Implements IRepository.TT_NOBALANCEDUE
        Get
            Return _TT_NOBALANCEDUE
        End Get
        Set(value As String)
            ' TT_NOBALANCEDUE and TT_NOCHANGEDUE are checked and stored separately, so one
            ' assignment can change one of them without touching the other.
            If String.Equals(_TT_NOBALANCEDUE, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOBALANCEDUE = value
                OnPropertyChanged(NameOf(TT_NOBALANCEDUE))
            End If
        End Set
    End Property
    Public Property TT_NOCHANGEDUE As String Implements IRepository.TT_NOCHANGEDUE
        Get
            Return _TT_NOCHANGEDUE
        End Get
        Set(value As String)
            If String.Equals(_TT_NOCHANGEDUE, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOCHANGEDUE = value
                ' Listeners bound to TT_NOCHANGEDUE refresh only when this line runs, which
                ' happens only after the ordinal check has found a real difference.
                OnPropertyChanged(NameOf(TT_NOCHANGEDUE))
            End If
        End Set
    End Property
    Public Property TT_NOCUSTOMERASSIGNED As String Implements IRepository.TT_NOCUSTOMERASSIGNED
        Get
            Return _TT_NOCUSTOMERASSIGNED
        End Get
        Set(value As String)
            ' Assigning Nothing over Nothing matches and returns here, so the event fires only
            ' once, when text first replaces Nothing.
            If String.Equals(_TT_NOCUSTOMERASSIGNED, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOCUSTOMERASSIGNED = value
                OnPropertyChanged(NameOf(TT_NOCUSTOMERASSIGNED))
            End If
        End Set
    End Property
    Public Property TT_NODEVICEHISTORYFOUND As String Implements IRepository.TT_NODEVICEHISTORYFOUND
        Get
            Return _TT_NODEVICEHISTORYFOUND
        End Get
        Set(value As String)
            ' Example: with "No history" stored, assigning "No history." with a trailing full stop
            ' differs in one character, so the field is replaced and TT_NODEVICEHISTORYFOUND is
            ' announced.
            If String.Equals(_TT_NODEVICEHISTORYFOUND, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NODEVICEHISTORYFOUND = value
                OnPropertyChanged(NameOf(TT_NODEVICEHISTORYFOUND))
            End If
        End Set
    End Property
    Public Property TT_NOJOBSASSIGNED As String Implements IRepository.TT_NOJOBSASSIGNED
        Get
            Return _TT_NOJOBSASSIGNED
        End Get
        Set(value As String)
            If String.Equals(_TT_NOJOBSASSIGNED, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOJOBSASSIGNED = value
                ' The notification runs synchronously within the setter, so the setter returns
                ' only after OnPropertyChanged has finished.
                OnPropertyChanged(NameOf(TT_NOJOBSASSIGNED))
            End If
        End Set
    End Property
    Public Property TT_NOLINEITEMDISCOUNTSETFOR As String Implements IRepository.TT_NOLINEITEMDISCOUNTSETFOR
        Get
            Return _TT_NOLINEITEMDISCOUNTSETFOR
        End Get
        Set(value As String)
            ' Any text is accepted, so an assigned value that is meant to be completed by the
            ' caller, for example with a name appended, is stored and compared as it stands.
            If String.Equals(_TT_NOLINEITEMDISCOUNTSETFOR, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOLINEITEMDISCOUNTSETFOR = value
                OnPropertyChanged(NameOf(TT_NOLINEITEMDISCOUNTSETFOR))
            End If
        End Set
    End Property
    Public Property TT_NOLOYALTYCARD As String Implements IRepository.TT_NOLOYALTYCARD
        Get
            Return _TT_NOLOYALTYCARD
        End Get
        Set(value As String)
            If String.Equals(_TT_NOLOYALTYCARD, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOLOYALTYCARD = value
                ' The name passed is the class property's name. Here it matches the IRepository
                ' member listed in the Implements clause.
                OnPropertyChanged(NameOf(TT_NOLOYALTYCARD))
            End If
        End Set
    End Property
    Public Property TT_NONCASHGRATUITIES As String Implements IRepository.TT_NONCASHGRATUITIES
        Get
            Return _TT_NONCASHGRATUITIES
        End Get
        Set(value As String)
            ' TT_NONCASHGRATUITIES and TT_NONCASHTIPS are compared independently, so identical
            ' text in both is allowed and each announces only its own change.
            If String.Equals(_TT_NONCASHGRATUITIES, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NONCASHGRATUITIES = value
                OnPropertyChanged(NameOf(TT_NONCASHGRATUITIES))
            End If
        End Set
    End Property
    Public Property TT_NONCASHTIPS As String Implements IRepository.TT_NONCASHTIPS
        Get
            Return _TT_NONCASHTIPS
        End Get
        Set(value As String)
            If String.Equals(_TT_NONCASHTIPS, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NONCASHTIPS = value
                OnPropertyChanged(NameOf(TT_NONCASHTIPS))
            End If
        End Set
    End Property
    Public Property TT_NONCASHTIPSDETAIL As String Implements IRepository.TT_NONCASHTIPSDETAIL
        Get
            Return _TT_NONCASHTIPSDETAIL
        End Get
        Set(value As String)
            If String.Equals(_TT_NONCASHTIPSDETAIL, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NONCASHTIPSDETAIL = value
                ' TT_NONCASHTIPSDETAIL and TT_NONCASHTIPSREPORT begin with "TT_NONCASHTIPS", so
                ' listeners must match whole names to tell these events from TT_NONCASHTIPS.
                OnPropertyChanged(NameOf(TT_NONCASHTIPSDETAIL))
            End If
        End Set
    End Property
    Public Property TT_NONCASHTIPSREPORT As String Implements IRepository.TT_NONCASHTIPSREPORT
        Get
            Return _TT_NONCASHTIPSREPORT
        End Get
        Set(value As String)
            If String.Equals(_TT_NONCASHTIPSREPORT, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NONCASHTIPSREPORT = value
                OnPropertyChanged(NameOf(TT_NONCASHTIPSREPORT))
            End If
        End Set
    End Property
    Public Property TT_NORECEIPT As String Implements IRepository.TT_NORECEIPT
        Get
            Return _TT_NORECEIPT
        End Get
        Set(value As String)
            ' The check compares the whole string, so two values that share their first characters
            ' but differ later still count as different.
            If String.Equals(_TT_NORECEIPT, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NORECEIPT = value
                OnPropertyChanged(NameOf(TT_NORECEIPT))
            End If
        End Set
    End Property
    Public Property TT_NORECORDS As String Implements IRepository.TT_NORECORDS
        Get
            Return _TT_NORECORDS
        End Get
        Set(value As String)
            ' A handler that writes different text back to TT_NORECORDS during its own event
            ' starts a second nested notification, because the new text passes this check.
            If String.Equals(_TT_NORECORDS, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NORECORDS = value
                OnPropertyChanged(NameOf(TT_NORECORDS))
            End If
        End Set
    End Property
    Public Property TT_NOREGISTEREDDEVICESDEFINED As String Implements IRepository.TT_NOREGISTEREDDEVICESDEFINED
        Get
            Return _TT_NOREGISTEREDDEVICESDEFINED
        End Get
        Set(value As String)
            If String.Equals(_TT_NOREGISTEREDDEVICESDEFINED, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOREGISTEREDDEVICESDEFINED = value
                ' Once the field is written, every later read of TT_NOREGISTEREDDEVICESDEFINED
                ' returns this text until a different value is accepted.
                OnPropertyChanged(NameOf(TT_NOREGISTEREDDEVICESDEFINED))
            End If
        End Set
    End Property
    Public Property TT_NOREWARDSCARD As String Implements IRepository.TT_NOREWARDSCARD
        Get
            Return _TT_NOREWARDSCARD
        End Get
        Set(value As String)
            If String.Equals(_TT_NOREWARDSCARD, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOREWARDSCARD = value
                OnPropertyChanged(NameOf(TT_NOREWARDSCARD))
            End If
        End Set
    End Property
    Public Property TT_NOSALE As String Implements IRepository.TT_NOSALE
        Get
            Return _TT_NOSALE
        End Get
        Set(value As String)
            ' Reapplying the same text leaves _TT_NOSALE unchanged, so a listener that compares
            ' object identity sees the same reference as before.
            If String.Equals(_TT_NOSALE, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOSALE = value
                OnPropertyChanged(NameOf(TT_NOSALE))
            End If
        End Set
    End Property
    Public Property TT_NOSHOW As String Implements IRepository.TT_NOSHOW
        Get
            Return _TT_NOSHOW
        End Get
        Set(value As String)
            If String.Equals(_TT_NOSHOW, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOSHOW = value
                OnPropertyChanged(NameOf(TT_NOSHOW))
            End If
        End Set
    End Property
    Public Property TT_NOTCLOCKEDIN As String Implements IRepository.TT_NOTCLOCKEDIN
        Get
            Return _TT_NOTCLOCKEDIN
        End Get
        Set(value As String)
            ' The setter has no side effects beyond the single field and the single notification,
            ' so TT_NOTCLOCKEDIN can be assigned at any point in a loading sequence.
            If String.Equals(_TT_NOTCLOCKEDIN, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOTCLOCKEDIN = value
                OnPropertyChanged(NameOf(TT_NOTCLOCKEDIN))
            End If
        End Set
    End Property
    ''' <summary>
    ''' TT_NOTE and TT_NOTES share a prefix but not storage, and each notifies only under its own
    ''' name.
    ''' </summary>
    Public Property TT_NOTE As String Implements IRepository.TT_NOTE
        Get
            Return _TT_NOTE
        End Get
        Set(value As String)
            If String.Equals(_TT_NOTE, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOTE = value
                ' Only "TT_NOTE" is announced here. A listener waiting for "TT_NOTES" is not
                ' called when this value changes.
                OnPropertyChanged(NameOf(TT_NOTE))
            End If
        End Set
    End Property
    Public Property TT_NOTES As String Implements IRepository.TT_NOTES
        Get
            Return _TT_NOTES
        End Get
        Set(value As String)
            If String.Equals(_TT_NOTES, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOTES = value
                OnPropertyChanged(NameOf(TT_NOTES))
            End If
        End Set
    End Property
    Public Property TT_NOTIP As String Implements IRepository.TT_NOTIP
        Get
            Return _TT_NOTIP
        End Get
        Set(value As String)
            ' Example: with "No tip" stored, assigning "No Tip" passes the check and stores the
            ' capitalised text. A later "No Tip" then matches and returns.
            If String.Equals(_TT_NOTIP, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOTIP = value
                OnPropertyChanged(NameOf(TT_NOTIP))
            End If
        End Set
    End Property
    Public Property TT_NOTIPADDED As String Implements IRepository.TT_NOTIPADDED
        Get
            Return _TT_NOTIPADDED
        End Get
        Set(value As String)
            If String.Equals(_TT_NOTIPADDED, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOTIPADDED = value
                ' TT_NOTIPADDED raises its own event only. Listeners on TT_NOTIP see nothing when
                ' this value changes.
                OnPropertyChanged(NameOf(TT_NOTIPADDED))
            End If
        End Set
    End Property
    Public Property TT_NOTVOIDSALEPRESSADDBUTTON As String Implements IRepository.TT_NOTVOIDSALEPRESSADDBUTTON
        Get
            Return _TT_NOTVOIDSALEPRESSADDBUTTON
        End Get
        Set(value As String)
            ' Long sentence-like text goes through the same single ordinal comparison as short
            ' values, and no length or format check is made.
            If String.Equals(_TT_NOTVOIDSALEPRESSADDBUTTON, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NOTVOIDSALEPRESSADDBUTTON = value
                OnPropertyChanged(NameOf(TT_NOTVOIDSALEPRESSADDBUTTON))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Like TT_My, this property keeps mixed casing, and the event argument is exactly "TT_Now".
    ''' </summary>
    Public Property TT_Now As String Implements IRepository.TT_Now
        Get
            Return _TT_Now
        End Get
        Set(value As String)
            If String.Equals(_TT_Now, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_Now = value
                ' The event argument keeps the mixed casing of the declaration, so listeners must
                ' compare against "TT_Now" exactly.
                OnPropertyChanged(NameOf(TT_Now))
            End If
        End Set
    End Property
    Public Property TT_NUMBER As String Implements IRepository.TT_NUMBER
        Get
            Return _TT_NUMBER
        End Get
        Set(value As String)
            ' Digits are compared as characters, not as numbers, so "No." and "Nr." are simply
            ' different text and swapping one for the other notifies.
            If String.Equals(_TT_NUMBER, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_NUMBER = value
                OnPropertyChanged(NameOf(TT_NUMBER))
            End If
        End Set
    End Property
    Public Property TT_OCCASION As String Implements IRepository.TT_OCCASION
        Get
            Return _TT_OCCASION
        End Get
        Set(value As String)
            If String.Equals(_TT_OCCASION, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_OCCASION = value
                OnPropertyChanged(NameOf(TT_OCCASION))
            End If
        End Set
    End Property
    Public Property TT_OF As String Implements IRepository.TT_OF
        Get
            Return _TT_OF
        End Get
        Set(value As String)
            ' Short connective text such as this is stored and announced under the same rule, and
            ' a single changed character is enough to pass the check.
            If String.Equals(_TT_OF, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_OF = value
                OnPropertyChanged(NameOf(TT_OF))
            End If
        End Set
    End Property
    Public Property TT_OK As String Implements IRepository.TT_OK
        Get
            Return _TT_OK
        End Get
        Set(value As String)
            If String.Equals(_TT_OK, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_OK = value
                ' When several properties change together, listeners receive one event per changed
                ' property, in the order the setters are called.
                OnPropertyChanged(NameOf(TT_OK))
            End If
        End Set
    End Property
    Public Property TT_ONETIMEDISCOUNT As String Implements IRepository.TT_ONETIMEDISCOUNT
        Get
            Return _TT_ONETIMEDISCOUNT
        End Get
        Set(value As String)
            If String.Equals(_TT_ONETIMEDISCOUNT, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_ONETIMEDISCOUNT = value
                OnPropertyChanged(NameOf(TT_ONETIMEDISCOUNT))
            End If
        End Set
    End Property
    Public Property TT_ONETIMEPRICECHANGEFOR As String Implements IRepository.TT_ONETIMEPRICECHANGEFOR
        Get
            Return _TT_ONETIMEPRICECHANGEFOR
        End Get
        Set(value As String)
            ' Stored text may include spacing or punctuation at its end, and this check treats
            ' that spacing as part of the value, so trimmed and untrimmed forms count as
            ' different.
            If String.Equals(_TT_ONETIMEPRICECHANGEFOR, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_ONETIMEPRICECHANGEFOR = value
                OnPropertyChanged(NameOf(TT_ONETIMEPRICECHANGEFOR))
            End If
        End Set
    End Property
    Public Property TT_OPEN As String Implements IRepository.TT_OPEN
        Get
            Return _TT_OPEN
        End Get
        Set(value As String)
            If String.Equals(_TT_OPEN, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_OPEN = value
                ' Only the TT_OPEN name is raised. TT_OPENDELIVERIES, TT_OPENORDER and the other
                ' names that start with TT_OPEN are not notified by this assignment.
                OnPropertyChanged(NameOf(TT_OPEN))
            End If
        End Set
    End Property
    Public Property TT_OPENDELIVERIES As String Implements IRepository.TT_OPENDELIVERIES
        Get
            Return _TT_OPENDELIVERIES
        End Get
        Set(value As String)
            If String.Equals(_TT_OPENDELIVERIES, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_OPENDELIVERIES = value
                OnPropertyChanged(NameOf(TT_OPENDELIVERIES))
            End If
        End Set
    End Property
    Public Property TT_OPENORDER As String Implements IRepository.TT_OPENORDER
        Get
            Return _TT_OPENORDER
        End Get
        Set(value As String)
            ' TT_OPENORDER is compared with its own field only, so identical text stored in
            ' TT_OPENORDERS has no effect on this check.
            If String.Equals(_TT_OPENORDER, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_OPENORDER = value
                OnPropertyChanged(NameOf(TT_OPENORDER))
            End If
        End Set
    End Property
    ''' <summary>
    ''' TT_OPENORDERS, TT_OPENORDERSCOUNT and TT_OPENORDERSTOTAL each hold plain String values. The
    ''' setter does not parse or format them, so whatever text is assigned is stored as given.
    ''' </summary>
    Public Property TT_OPENORDERS As String Implements IRepository.TT_OPENORDERS
        Get
            Return _TT_OPENORDERS
        End Get
        Set(value As String)
            If String.Equals(_TT_OPENORDERS, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_OPENORDERS = value
                ' A listener that filters by prefix on "TT_OPENORDERS" would also receive events
                ' for TT_OPENORDERSCOUNT and TT_OPENORDERSTOTAL, so it must compare whole names.
                OnPropertyChanged(NameOf(TT_OPENORDERS))
            End If
        End Set
    End Property
    Public Property TT_OPENORDERSCOUNT As String Implements IRepository.TT_OPENORDERSCOUNT
        Get
            Return _TT_OPENORDERSCOUNT
        End Get
        Set(value As String)
            If String.Equals(_TT_OPENORDERSCOUNT, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_OPENORDERSCOUNT = value
                ' As with every property in this block, one accepted assignment produces exactly
                ' one call to OnPropertyChanged, carrying this property's name.
                OnPropertyChanged(NameOf(TT_OPENORDERSCOUNT))
            End If
        End Set
    End Property
    Public Property TT_OPENORDERSTOTAL As String Implements IRepository.TT_OPENORDERSTOTAL
        Get
            Return _TT_OPENORDERSTOTAL
        End Get
        Set(value As String)
            ' Assigning Nothing over existing text counts as a change here, so the field becomes
            ' Nothing and listeners then read Nothing back from the getter.
            If String.Equals(_TT_OPENORDERSTOTAL, value, StringComparison.Ordinal) Then
                Return
            Else
                _TT_OPENORDERSTOTAL = value
                ' After this call, reading TT_OPENORDERSTOTAL returns the text just stored until a
                ' different value is assigned.
                OnPropertyChanged(NameOf(TT_OPENORDERSTOTAL))
            End If
        End Set
    End Property
#End Region


End Class
