' Holds a block of text values for the partial Repository class, from TT_STATUS through TT_TOTAL,
' each a String property over its own private field. Reading a property returns the field directly
' and raises nothing. Writing goes through a setter that skips text equal to what is stored, saves
' the new text, and then calls RaisePropertyChanged with the property's own name so anything bound
' to it reloads. Within this file no property reads or writes another's field, so the properties
' can be assigned in any order. Each is also reached through the IRepository member named in its
' Implements clause.
Partial Public Class Repository

    ''' <summary>
    ''' Every caption property in this file follows the same three steps: compare, store, then
    ''' notify. A new caption needs a private field and a property written this way. The field, the
    ''' property and the NameOf argument must all name the same caption. The setter does no parsing
    ''' or validation, so any text, including Nothing, is stored exactly as given.
    ''' </summary>
    Public Property TT_STATUS As String Implements IRepository.TT_STATUS
        Get
            ' The getter adds no fallback or formatting, so a bound view receives exactly the text
            ' the setter last kept, Nothing included.
            Return _TT_STATUS
        End Get
        Set(value As String)
            ' The shared String.Equals compares ordinally and case-sensitively and accepts Nothing
            ' on either side, so this check never throws. Two Nothing values count as equal, so
            ' assigning Nothing to a caption that was never set raises nothing. Nothing and "" are
            ' not equal, so assigning "" to an unset caption does raise a notification. A change
            ' only in letter case, such as "Status" to "STATUS", also counts as a change and
            ' notifies. Reassigning identical text returns early, so reloading the same language
            ' does not refresh every bound screen.
            If String.Equals(_TT_STATUS, value) Then Return
            ' The field is written before the notification is raised. Any handler that reads the
            ' property back while handling the change then sees the new text rather than the old
            ' one. Swapping these two lines would hand listeners stale text.
            _TT_STATUS = value
            ' NameOf ties the reported name to the property itself, so a rename changes both
            ' together. A hand-typed string here would fall out of step after a rename and no
            ' longer name this property.
            RaisePropertyChanged(NameOf(TT_STATUS))
        End Set
    End Property
    ''' <summary>
    ''' TT_STOPTIMER and TT_STOPTIMERS, a few properties below, are distinct captions with distinct
    ''' fields. The names differ only by a trailing S, so a binding that adds or drops it quietly
    ''' shows the other text.
    ''' </summary>
    Public Property TT_STOPTIMER As String Implements IRepository.TT_STOPTIMER
        Get
            Return _TT_STOPTIMER
        End Get
        Set(value As String)
            ' A handler that writes the text it has just read back into this property matches the
            ' stored value here and returns. An echo from a two-way binding therefore cannot start
            ' a loop of notifications.
            If String.Equals(_TT_STOPTIMER, value) Then Return
            _TT_STOPTIMER = value
            RaisePropertyChanged(NameOf(TT_STOPTIMER))
        End Set
    End Property
    ''' <summary>
    ''' Code that holds the repository only as IRepository still runs this setter through the
    ''' Implements clause, so writes made through the interface notify bound views just as direct
    ''' writes do.
    ''' </summary>
    Public Property TT_STOPTIMERCANNOTRESTART As String Implements IRepository.TT_STOPTIMERCANNOTRESTART
        Get
            Return _TT_STOPTIMERCANNOTRESTART
        End Get
        Set(value As String)
            ' The check compares characters only. "Stop" and "Stop " with a trailing space differ,
            ' so text that gains or loses whitespace on reload is treated as new and notifies.
            If String.Equals(_TT_STOPTIMERCANNOTRESTART, value) Then Return
            _TT_STOPTIMERCANNOTRESTART = value
            RaisePropertyChanged(NameOf(TT_STOPTIMERCANNOTRESTART))
        End Set
    End Property
    Public Property TT_STOPTIMERCONFIRMATION As String Implements IRepository.TT_STOPTIMERCONFIRMATION
        Get
            Return _TT_STOPTIMERCONFIRMATION
        End Get
        Set(value As String)
            ' Text that looks identical can still differ here. An accented letter stored as one
            ' character and the same letter built from a base letter plus a combining mark compare
            ' unequal, so the setter stores the text and notifies.
            If String.Equals(_TT_STOPTIMERCONFIRMATION, value) Then Return
            _TT_STOPTIMERCONFIRMATION = value
            RaisePropertyChanged(NameOf(TT_STOPTIMERCONFIRMATION))
        End Set
    End Property
    Public Property TT_STOPTIMERS As String Implements IRepository.TT_STOPTIMERS
        Get
            Return _TT_STOPTIMERS
        End Get
        Set(value As String)
            If String.Equals(_TT_STOPTIMERS, value) Then Return
            _TT_STOPTIMERS = value
            RaisePropertyChanged(NameOf(TT_STOPTIMERS))
        End Set
    End Property
    ''' <summary>
    ''' TT_STREET and TT_STREETNUMBER are independent. Setting one neither updates nor notifies the
    ''' other, so a screen showing both needs both assigned.
    ''' </summary>
    Public Property TT_STREET As String Implements IRepository.TT_STREET
        Get
            Return _TT_STREET
        End Get
        Set(value As String)
            If String.Equals(_TT_STREET, value) Then Return
            _TT_STREET = value
            RaisePropertyChanged(NameOf(TT_STREET))
        End Set
    End Property
    Public Property TT_STREETNUMBER As String Implements IRepository.TT_STREETNUMBER
        Get
            Return _TT_STREETNUMBER
        End Get
        Set(value As String)
            ' TT_STREETNUMBER holds text, so a value such as "12A" is kept exactly as given and
            ' the setter reads no number from it.
            If String.Equals(_TT_STREETNUMBER, value) Then Return
            _TT_STREETNUMBER = value
            RaisePropertyChanged(NameOf(TT_STREETNUMBER))
        End Set
    End Property
    Public Property TT_SUBHEADER As String Implements IRepository.TT_SUBHEADER
        Get
            Return _TT_SUBHEADER
        End Get
        Set(value As String)
            If String.Equals(_TT_SUBHEADER, value) Then Return
            _TT_SUBHEADER = value
            RaisePropertyChanged(NameOf(TT_SUBHEADER))
        End Set
    End Property
    ''' <summary>
    ''' TT_SUBJECT shares no field with TT_SUBHEADER above it, and each setter raises a notification
    ''' for its own name only.
    ''' </summary>
    Public Property TT_SUBJECT As String Implements IRepository.TT_SUBJECT
        Get
            Return _TT_SUBJECT
        End Get
        Set(value As String)
            If String.Equals(_TT_SUBJECT, value) Then Return
            _TT_SUBJECT = value
            RaisePropertyChanged(NameOf(TT_SUBJECT))
        End Set
    End Property
    ''' <summary>
    ''' TT_SUBMIT, TT_SUBMITANDSETTLE and TT_SUBMITONLY each keep their own text. None is built from
    ''' another, so changing TT_SUBMIT leaves the two longer captions unchanged.
    ''' </summary>
    Public Property TT_SUBMIT As String Implements IRepository.TT_SUBMIT
        Get
            Return _TT_SUBMIT
        End Get
        Set(value As String)
            If String.Equals(_TT_SUBMIT, value) Then Return
            _TT_SUBMIT = value
            RaisePropertyChanged(NameOf(TT_SUBMIT))
        End Set
    End Property
    Public Property TT_SUBMITANDSETTLE As String Implements IRepository.TT_SUBMITANDSETTLE
        Get
            Return _TT_SUBMITANDSETTLE
        End Get
        Set(value As String)
            If String.Equals(_TT_SUBMITANDSETTLE, value) Then Return
            _TT_SUBMITANDSETTLE = value
            RaisePropertyChanged(NameOf(TT_SUBMITANDSETTLE))
        End Set
    End Property
    Public Property TT_SUBMITONLY As String Implements IRepository.TT_SUBMITONLY
        Get
            Return _TT_SUBMITONLY
        End Get
        Set(value As String)
            If String.Equals(_TT_SUBMITONLY, value) Then Return
            _TT_SUBMITONLY = value
            RaisePropertyChanged(NameOf(TT_SUBMITONLY))
        End Set
    End Property
    Public Property TT_SUBMITORDERERROR As String Implements IRepository.TT_SUBMITORDERERROR
        Get
            Return _TT_SUBMITORDERERROR
        End Get
        Set(value As String)
            ' An error caption is stored and notified like any other text. The setter does not
            ' tell message text from labels and contains no check that could reject an input.
            If String.Equals(_TT_SUBMITORDERERROR, value) Then Return
            _TT_SUBMITORDERERROR = value
            RaisePropertyChanged(NameOf(TT_SUBMITORDERERROR))
        End Set
    End Property
    Public Property TT_SUBMITSERIALNUMBERREQUEST As String Implements IRepository.TT_SUBMITSERIALNUMBERREQUEST
        Get
            Return _TT_SUBMITSERIALNUMBERREQUEST
        End Get
        Set(value As String)
            If String.Equals(_TT_SUBMITSERIALNUMBERREQUEST, value) Then Return
            _TT_SUBMITSERIALNUMBERREQUEST = value
            RaisePropertyChanged(NameOf(TT_SUBMITSERIALNUMBERREQUEST))
        End Set
    End Property
    ''' <summary>
    ''' TT_SUBSIDYAMOUNT is a String like its neighbours. A value such as "12.50" is kept and
    ''' compared as characters, so a later "12.5" counts as a different text and notifies.
    ''' </summary>
    Public Property TT_SUBSIDYAMOUNT As String Implements IRepository.TT_SUBSIDYAMOUNT
        Get
            Return _TT_SUBSIDYAMOUNT
        End Get
        Set(value As String)
            If String.Equals(_TT_SUBSIDYAMOUNT, value) Then Return
            _TT_SUBSIDYAMOUNT = value
            RaisePropertyChanged(NameOf(TT_SUBSIDYAMOUNT))
        End Set
    End Property
    ''' <summary>
    ''' TT_SUBTOTAL and TT_TOTAL at the end of this file are unrelated fields, and nothing here
    ''' derives one from the other.
    ''' </summary>
    Public Property TT_SUBTOTAL As String Implements IRepository.TT_SUBTOTAL
        Get
            Return _TT_SUBTOTAL
        End Get
        Set(value As String)
            If String.Equals(_TT_SUBTOTAL, value) Then Return
            _TT_SUBTOTAL = value
            RaisePropertyChanged(NameOf(TT_SUBTOTAL))
        End Set
    End Property
    Public Property TT_SUMMARY As String Implements IRepository.TT_SUMMARY
        Get
            Return _TT_SUMMARY
        End Get
        Set(value As String)
            If String.Equals(_TT_SUMMARY, value) Then Return
            _TT_SUMMARY = value
            RaisePropertyChanged(NameOf(TT_SUMMARY))
        End Set
    End Property
    ''' <summary>
    ''' TT_SURCHARGE, TT_SURCHARGEDETAILS and TT_SURCHARGES share a prefix but not storage, and each
    ''' notifies under its own name only.
    ''' </summary>
    Public Property TT_SURCHARGE As String Implements IRepository.TT_SURCHARGE
        Get
            Return _TT_SURCHARGE
        End Get
        Set(value As String)
            If String.Equals(_TT_SURCHARGE, value) Then Return
            _TT_SURCHARGE = value
            RaisePropertyChanged(NameOf(TT_SURCHARGE))
        End Set
    End Property
    Public Property TT_SURCHARGEDETAILS As String Implements IRepository.TT_SURCHARGEDETAILS
        Get
            Return _TT_SURCHARGEDETAILS
        End Get
        Set(value As String)
            If String.Equals(_TT_SURCHARGEDETAILS, value) Then Return
            _TT_SURCHARGEDETAILS = value
            RaisePropertyChanged(NameOf(TT_SURCHARGEDETAILS))
        End Set
    End Property
    Public Property TT_SURCHARGES As String Implements IRepository.TT_SURCHARGES
        Get
            Return _TT_SURCHARGES
        End Get
        Set(value As String)
            If String.Equals(_TT_SURCHARGES, value) Then Return
            _TT_SURCHARGES = value
            RaisePropertyChanged(NameOf(TT_SURCHARGES))
        End Set
    End Property
    ''' <summary>
    ''' TT_SWIPE_CARD and TT_SWIPECARD are two separate captions, each with its own field. Setting
    ''' one neither changes nor notifies the other, so a screen bound to one will not pick up text
    ''' loaded into the other.
    ''' </summary>
    Public Property TT_SWIPE_CARD As String Implements IRepository.TT_SWIPE_CARD
        Get
            Return _TT_SWIPE_CARD
        End Get
        Set(value As String)
            If String.Equals(_TT_SWIPE_CARD, value) Then Return
            _TT_SWIPE_CARD = value
            RaisePropertyChanged(NameOf(TT_SWIPE_CARD))
        End Set
    End Property
    ''' <summary>
    ''' This is the counterpart of TT_SWIPE_CARD above. The two differ only by the underscore, so a
    ''' binding or loader that mixes up the spelling reads or writes the other caption.
    ''' </summary>
    Public Property TT_SWIPECARD As String Implements IRepository.TT_SWIPECARD
        Get
            Return _TT_SWIPECARD
        End Get
        Set(value As String)
            If String.Equals(_TT_SWIPECARD, value) Then Return
            _TT_SWIPECARD = value
            RaisePropertyChanged(NameOf(TT_SWIPECARD))
        End Set
    End Property
    ''' <summary>
    ''' TT_SWIPECARDSTARTTRANSACTION begins with the name TT_SWIPECARD but is unrelated to it and to
    ''' TT_SWIPE_CARD. Assigning any of the three leaves the other two as they were.
    ''' </summary>
    Public Property TT_SWIPECARDSTARTTRANSACTION As String Implements IRepository.TT_SWIPECARDSTARTTRANSACTION
        Get
            Return _TT_SWIPECARDSTARTTRANSACTION
        End Get
        Set(value As String)
            If String.Equals(_TT_SWIPECARDSTARTTRANSACTION, value) Then Return
            _TT_SWIPECARDSTARTTRANSACTION = value
            RaisePropertyChanged(NameOf(TT_SWIPECARDSTARTTRANSACTION))
        End Set
    End Property
    Public Property TT_SWIPED As String Implements IRepository.TT_SWIPED
        Get
            Return _TT_SWIPED
        End Get
        Set(value As String)
            If String.Equals(_TT_SWIPED, value) Then Return
            _TT_SWIPED = value
            RaisePropertyChanged(NameOf(TT_SWIPED))
        End Set
    End Property
    Public Property TT_SWIPETHECARD As String Implements IRepository.TT_SWIPETHECARD
        Get
            Return _TT_SWIPETHECARD
        End Get
        Set(value As String)
            If String.Equals(_TT_SWIPETHECARD, value) Then Return
            _TT_SWIPETHECARD = value
            RaisePropertyChanged(NameOf(TT_SWIPETHECARD))
        End Set
    End Property
    ''' <summary>
    ''' The Implements clause ties this property to its IRepository member by that member's name,
    ''' not by the property's own. Renaming only the property still compiles, but NameOf then
    ''' reports the new name, and bindings written against the old name no longer match it.
    ''' </summary>
    Public Property TT_SWIPETHECARDORENTERTHECARDNUMBER As String Implements IRepository.TT_SWIPETHECARDORENTERTHECARDNUMBER
        Get
            Return _TT_SWIPETHECARDORENTERTHECARDNUMBER
        End Get
        Set(value As String)
            If String.Equals(_TT_SWIPETHECARDORENTERTHECARDNUMBER, value) Then Return
            _TT_SWIPETHECARDORENTERTHECARDNUMBER = value
            RaisePropertyChanged(NameOf(TT_SWIPETHECARDORENTERTHECARDNUMBER))
        End Set
    End Property
    ''' <summary>
    ''' This caption and TT_SWIPETHECARDORENTERTHECARDNUMBER above differ partway through a long
    ''' name. A binding that mixes them up still finds a valid property and shows the wrong text.
    ''' </summary>
    Public Property TT_SWIPETHELOYALTYCARDORENTERTHENUMBER As String Implements IRepository.TT_SWIPETHELOYALTYCARDORENTERTHENUMBER
        Get
            Return _TT_SWIPETHELOYALTYCARDORENTERTHENUMBER
        End Get
        Set(value As String)
            If String.Equals(_TT_SWIPETHELOYALTYCARDORENTERTHENUMBER, value) Then Return
            _TT_SWIPETHELOYALTYCARDORENTERTHENUMBER = value
            RaisePropertyChanged(NameOf(TT_SWIPETHELOYALTYCARDORENTERTHENUMBER))
        End Set
    End Property
    ''' <summary>
    ''' TT_SYSTEM is a separate caption from the longer names ending in MANAGERSYSTEM further down,
    ''' and each has its own field.
    ''' </summary>
    Public Property TT_SYSTEM As String Implements IRepository.TT_SYSTEM
        Get
            Return _TT_SYSTEM
        End Get
        Set(value As String)
            If String.Equals(_TT_SYSTEM, value) Then Return
            _TT_SYSTEM = value
            RaisePropertyChanged(NameOf(TT_SYSTEM))
        End Set
    End Property
    ''' <summary>
    ''' TT_TAB, TT_TABS, TT_TABLE and TT_TABLES are four separate captions. The singular and plural
    ''' forms are stored apart and must each be assigned.
    ''' </summary>
    Public Property TT_TAB As String Implements IRepository.TT_TAB
        Get
            Return _TT_TAB
        End Get
        Set(value As String)
            If String.Equals(_TT_TAB, value) Then Return
            _TT_TAB = value
            RaisePropertyChanged(NameOf(TT_TAB))
        End Set
    End Property
    Public Property TT_TABLE As String Implements IRepository.TT_TABLE
        Get
            Return _TT_TABLE
        End Get
        Set(value As String)
            If String.Equals(_TT_TABLE, value) Then Return
            _TT_TABLE = value
            RaisePropertyChanged(NameOf(TT_TABLE))
        End Set
    End Property
    Public Property TT_TABLENAME As String Implements IRepository.TT_TABLENAME
        Get
            Return _TT_TABLENAME
        End Get
        Set(value As String)
            If String.Equals(_TT_TABLENAME, value) Then Return
            _TT_TABLENAME = value
            RaisePropertyChanged(NameOf(TT_TABLENAME))
        End Set
    End Property
    Public Property TT_TABLENOTINUSEMESSAGE As String Implements IRepository.TT_TABLENOTINUSEMESSAGE
        Get
            Return _TT_TABLENOTINUSEMESSAGE
        End Get
        Set(value As String)
            If String.Equals(_TT_TABLENOTINUSEMESSAGE, value) Then Return
            _TT_TABLENOTINUSEMESSAGE = value
            RaisePropertyChanged(NameOf(TT_TABLENOTINUSEMESSAGE))
        End Set
    End Property
    Public Property TT_TABLES As String Implements IRepository.TT_TABLES
        Get
            Return _TT_TABLES
        End Get
        Set(value As String)
            If String.Equals(_TT_TABLES, value) Then Return
            _TT_TABLES = value
            RaisePropertyChanged(NameOf(TT_TABLES))
        End Set
    End Property
    ''' <summary>
    ''' TT_TABLESETTINGS and TT_TABLETSETTINGS, two properties below, differ by a single T. Each has
    ''' its own field and notification, so a one-letter slip in a binding reads the other caption.
    ''' </summary>
    Public Property TT_TABLESETTINGS As String Implements IRepository.TT_TABLESETTINGS
        Get
            Return _TT_TABLESETTINGS
        End Get
        Set(value As String)
            If String.Equals(_TT_TABLESETTINGS, value) Then Return
            _TT_TABLESETTINGS = value
            RaisePropertyChanged(NameOf(TT_TABLESETTINGS))
        End Set
    End Property
    Public Property TT_TABLESTATUS As String Implements IRepository.TT_TABLESTATUS
        Get
            Return _TT_TABLESTATUS
        End Get
        Set(value As String)
            If String.Equals(_TT_TABLESTATUS, value) Then Return
            _TT_TABLESTATUS = value
            RaisePropertyChanged(NameOf(TT_TABLESTATUS))
        End Set
    End Property
    ''' <summary>
    ''' TT_TABLETID is typed String and stored as given. A value such as "07" is not normalised, so
    ''' assigning "7" afterwards counts as a change.
    ''' </summary>
    Public Property TT_TABLETID As String Implements IRepository.TT_TABLETID
        Get
            Return _TT_TABLETID
        End Get
        Set(value As String)
            If String.Equals(_TT_TABLETID, value) Then Return
            _TT_TABLETID = value
            RaisePropertyChanged(NameOf(TT_TABLETID))
        End Set
    End Property
    Public Property TT_TABLETSETTINGS As String Implements IRepository.TT_TABLETSETTINGS
        Get
            Return _TT_TABLETSETTINGS
        End Get
        Set(value As String)
            If String.Equals(_TT_TABLETSETTINGS, value) Then Return
            _TT_TABLETSETTINGS = value
            RaisePropertyChanged(NameOf(TT_TABLETSETTINGS))
        End Set
    End Property
    Public Property TT_TABS As String Implements IRepository.TT_TABS
        Get
            Return _TT_TABS
        End Get
        Set(value As String)
            If String.Equals(_TT_TABS, value) Then Return
            _TT_TABS = value
            RaisePropertyChanged(NameOf(TT_TABS))
        End Set
    End Property
    ''' <summary>
    ''' The TT_TAX group that follows, TT_TAXABLE, TT_TAXEXEMPT, TT_TAXRATE and TT_TAXSTATUS, shares
    ''' no state. Setting TT_TAX refreshes only the bindings on TT_TAX.
    ''' </summary>
    Public Property TT_TAX As String Implements IRepository.TT_TAX
        Get
            Return _TT_TAX
        End Get
        Set(value As String)
            If String.Equals(_TT_TAX, value) Then Return
            _TT_TAX = value
            RaisePropertyChanged(NameOf(TT_TAX))
        End Set
    End Property
    Public Property TT_TAXABLE As String Implements IRepository.TT_TAXABLE
        Get
            Return _TT_TAXABLE
        End Get
        Set(value As String)
            If String.Equals(_TT_TAXABLE, value) Then Return
            _TT_TAXABLE = value
            RaisePropertyChanged(NameOf(TT_TAXABLE))
        End Set
    End Property
    Public Property TT_TAXEXEMPT As String Implements IRepository.TT_TAXEXEMPT
        Get
            Return _TT_TAXEXEMPT
        End Get
        Set(value As String)
            If String.Equals(_TT_TAXEXEMPT, value) Then Return
            _TT_TAXEXEMPT = value
            RaisePropertyChanged(NameOf(TT_TAXEXEMPT))
        End Set
    End Property
    ''' <summary>
    ''' A rate caption such as "8%" is kept verbatim. "8 %" or "8.0%" would be stored as new text
    ''' and raise a notification, because no number is read from it.
    ''' </summary>
    Public Property TT_TAXRATE As String Implements IRepository.TT_TAXRATE
        Get
            Return _TT_TAXRATE
        End Get
        Set(value As String)
            If String.Equals(_TT_TAXRATE, value) Then Return
            _TT_TAXRATE = value
            RaisePropertyChanged(NameOf(TT_TAXRATE))
        End Set
    End Property
    ''' <summary>
    ''' TT_TAXSTATUS, TT_TABLESTATUS and TT_STATUS at the top of the file are three distinct names.
    ''' Raising a change for one leaves the bindings on the other two untouched.
    ''' </summary>
    Public Property TT_TAXSTATUS As String Implements IRepository.TT_TAXSTATUS
        Get
            Return _TT_TAXSTATUS
        End Get
        Set(value As String)
            If String.Equals(_TT_TAXSTATUS, value) Then Return
            _TT_TAXSTATUS = value
            RaisePropertyChanged(NameOf(TT_TAXSTATUS))
        End Set
    End Property
    Public Property TT_THEME As String Implements IRepository.TT_THEME
        Get
            Return _TT_THEME
        End Get
        Set(value As String)
            If String.Equals(_TT_THEME, value) Then Return
            _TT_THEME = value
            RaisePropertyChanged(NameOf(TT_THEME))
        End Set
    End Property
    ''' <summary>
    ''' Unlike most captions here, this name is in mixed case. NameOf reports it with exactly this
    ''' casing, and anything that looks the caption up by name must match that spelling letter for
    ''' letter.
    ''' </summary>
    Public Property TT_TheOrderCanBeSettledByRunningEndShiftOnTheManagerScreen As String Implements IRepository.TT_TheOrderCanBeSettledByRunningEndShiftOnTheManagerScreen
        Get
            Return _TT_TheOrderCanBeSettledByRunningEndShiftOnTheManagerScreen
        End Get
        Set(value As String)
            If String.Equals(_TT_TheOrderCanBeSettledByRunningEndShiftOnTheManagerScreen, value) Then Return
            _TT_TheOrderCanBeSettledByRunningEndShiftOnTheManagerScreen = value
            RaisePropertyChanged(NameOf(TT_TheOrderCanBeSettledByRunningEndShiftOnTheManagerScreen))
        End Set
    End Property
    ''' <summary>
    ''' Sentence-length captions follow the same compare, store and notify steps, and their length
    ''' does not change when a notification is raised.
    ''' </summary>
    Public Property TT_THEORIGINALORDERISVOIDEDANDANEWORDERISSAVEDFOREACHGUEST As String Implements IRepository.TT_THEORIGINALORDERISVOIDEDANDANEWORDERISSAVEDFOREACHGUEST
        Get
            Return _TT_THEORIGINALORDERISVOIDEDANDANEWORDERISSAVEDFOREACHGUEST
        End Get
        Set(value As String)
            If String.Equals(_TT_THEORIGINALORDERISVOIDEDANDANEWORDERISSAVEDFOREACHGUEST, value) Then Return
            _TT_THEORIGINALORDERISVOIDEDANDANEWORDERISSAVEDFOREACHGUEST = value
            RaisePropertyChanged(NameOf(TT_THEORIGINALORDERISVOIDEDANDANEWORDERISSAVEDFOREACHGUEST))
        End Set
    End Property
    ''' <summary>
    ''' TT_THISSETTINGCANBEACCESSEDINMANAGERSYSTEM and TT_THISSETTINGCANBEACCESSEDINORDERENTRYINFO
    ''' share their opening and differ only at the end, so check the full name when binding either.
    ''' </summary>
    Public Property TT_THISSETTINGCANBEACCESSEDINMANAGERSYSTEM As String Implements IRepository.TT_THISSETTINGCANBEACCESSEDINMANAGERSYSTEM
        Get
            Return _TT_THISSETTINGCANBEACCESSEDINMANAGERSYSTEM
        End Get
        Set(value As String)
            If String.Equals(_TT_THISSETTINGCANBEACCESSEDINMANAGERSYSTEM, value) Then Return
            _TT_THISSETTINGCANBEACCESSEDINMANAGERSYSTEM = value
            RaisePropertyChanged(NameOf(TT_THISSETTINGCANBEACCESSEDINMANAGERSYSTEM))
        End Set
    End Property
    Public Property TT_THISSETTINGCANBEACCESSEDINORDERENTRYINFO As String Implements IRepository.TT_THISSETTINGCANBEACCESSEDINORDERENTRYINFO
        Get
            Return _TT_THISSETTINGCANBEACCESSEDINORDERENTRYINFO
        End Get
        Set(value As String)
            If String.Equals(_TT_THISSETTINGCANBEACCESSEDINORDERENTRYINFO, value) Then Return
            _TT_THISSETTINGCANBEACCESSEDINORDERENTRYINFO = value
            RaisePropertyChanged(NameOf(TT_THISSETTINGCANBEACCESSEDINORDERENTRYINFO))
        End Set
    End Property
    ''' <summary>
    ''' TT_Time is in mixed case while its neighbours, such as TT_TIMEARRIVED, are upper case. The
    ''' notification carries the name "TT_Time" exactly as written, so lookups by name must use this
    ''' casing.
    ''' </summary>
    Public Property TT_Time As String Implements IRepository.TT_Time
        Get
            Return _TT_Time
        End Get
        Set(value As String)
            ' VB ignores case in identifiers, so the class cannot declare a TT_TIME beside this
            ' TT_Time. A new caption with that spelling would collide with this property.
            If String.Equals(_TT_Time, value) Then Return
            _TT_Time = value
            RaisePropertyChanged(NameOf(TT_Time))
        End Set
    End Property
    ''' <summary>
    ''' TT_TIMEARRIVED and TT_TIMESTARTED are separate texts, and neither is computed from TT_Time
    ''' or from the other.
    ''' </summary>
    Public Property TT_TIMEARRIVED As String Implements IRepository.TT_TIMEARRIVED
        Get
            Return _TT_TIMEARRIVED
        End Get
        Set(value As String)
            If String.Equals(_TT_TIMEARRIVED, value) Then Return
            _TT_TIMEARRIVED = value
            RaisePropertyChanged(NameOf(TT_TIMEARRIVED))
        End Set
    End Property
    Public Property TT_TIMECARD As String Implements IRepository.TT_TIMECARD
        Get
            Return _TT_TIMECARD
        End Get
        Set(value As String)
            If String.Equals(_TT_TIMECARD, value) Then Return
            _TT_TIMECARD = value
            RaisePropertyChanged(NameOf(TT_TIMECARD))
        End Set
    End Property
    Public Property TT_TIMECLOCK As String Implements IRepository.TT_TIMECLOCK
        Get
            Return _TT_TIMECLOCK
        End Get
        Set(value As String)
            ' TT_TIMECARD and TT_TIMECLOCK differ only in their last word, and each setter touches
            ' only its own field.
            If String.Equals(_TT_TIMECLOCK, value) Then Return
            _TT_TIMECLOCK = value
            RaisePropertyChanged(NameOf(TT_TIMECLOCK))
        End Set
    End Property
    Public Property TT_TIMESHEETACTIVITY As String Implements IRepository.TT_TIMESHEETACTIVITY
        Get
            Return _TT_TIMESHEETACTIVITY
        End Get
        Set(value As String)
            If String.Equals(_TT_TIMESHEETACTIVITY, value) Then Return
            _TT_TIMESHEETACTIVITY = value
            RaisePropertyChanged(NameOf(TT_TIMESHEETACTIVITY))
        End Set
    End Property
    Public Property TT_TIMESTARTED As String Implements IRepository.TT_TIMESTARTED
        Get
            Return _TT_TIMESTARTED
        End Get
        Set(value As String)
            If String.Equals(_TT_TIMESTARTED, value) Then Return
            _TT_TIMESTARTED = value
            RaisePropertyChanged(NameOf(TT_TIMESTARTED))
        End Set
    End Property
    ''' <summary>
    ''' TT_TIPABLESALES and TT_TIPABLESALESSUMMARY are independent, so updating the shorter caption
    ''' does not refresh the summary caption.
    ''' </summary>
    Public Property TT_TIPABLESALES As String Implements IRepository.TT_TIPABLESALES
        Get
            Return _TT_TIPABLESALES
        End Get
        Set(value As String)
            If String.Equals(_TT_TIPABLESALES, value) Then Return
            _TT_TIPABLESALES = value
            RaisePropertyChanged(NameOf(TT_TIPABLESALES))
        End Set
    End Property
    Public Property TT_TIPABLESALESSUMMARY As String Implements IRepository.TT_TIPABLESALESSUMMARY
        Get
            Return _TT_TIPABLESALESSUMMARY
        End Get
        Set(value As String)
            If String.Equals(_TT_TIPABLESALESSUMMARY, value) Then Return
            _TT_TIPABLESALESSUMMARY = value
            RaisePropertyChanged(NameOf(TT_TIPABLESALESSUMMARY))
        End Set
    End Property
    Public Property TT_TIPSEXCLUDEDMESSAGE As String Implements IRepository.TT_TIPSEXCLUDEDMESSAGE
        Get
            Return _TT_TIPSEXCLUDEDMESSAGE
        End Get
        Set(value As String)
            If String.Equals(_TT_TIPSEXCLUDEDMESSAGE, value) Then Return
            _TT_TIPSEXCLUDEDMESSAGE = value
            RaisePropertyChanged(NameOf(TT_TIPSEXCLUDEDMESSAGE))
        End Set
    End Property
    ''' <summary>
    ''' Percentage captions are plain text too. "15" and "15%" are different strings, and either
    ''' would be stored exactly as supplied.
    ''' </summary>
    Public Property TT_TIPSPERCENTAGE As String Implements IRepository.TT_TIPSPERCENTAGE
        Get
            Return _TT_TIPSPERCENTAGE
        End Get
        Set(value As String)
            If String.Equals(_TT_TIPSPERCENTAGE, value) Then Return
            _TT_TIPSPERCENTAGE = value
            RaisePropertyChanged(NameOf(TT_TIPSPERCENTAGE))
        End Set
    End Property
    ''' <summary>
    ''' Although this caption sits among colour-sounding names, it is typed as String like every
    ''' other caption. The setter stores the text unchanged and does nothing to interpret it.
    ''' </summary>
    Public Property TT_TITLEBARFOREGROUND As String Implements IRepository.TT_TITLEBARFOREGROUND
        Get
            Return _TT_TITLEBARFOREGROUND
        End Get
        Set(value As String)
            If String.Equals(_TT_TITLEBARFOREGROUND, value) Then Return
            _TT_TITLEBARFOREGROUND = value
            RaisePropertyChanged(NameOf(TT_TITLEBARFOREGROUND))
        End Set
    End Property
    ''' <summary>
    ''' TT_TO is a prefix of TT_TOTAL below and of TT_TOTALAMOUNT in the class's other captions, but
    ''' it shares no storage with either.
    ''' </summary>
    Public Property TT_TO As String Implements IRepository.TT_TO
        Get
            Return _TT_TO
        End Get
        Set(value As String)
            If String.Equals(_TT_TO, value) Then Return
            _TT_TO = value
            RaisePropertyChanged(NameOf(TT_TO))
        End Set
    End Property
    ''' <summary>
    ''' A caption added after this one should follow this file's pattern. The class's other text
    ''' properties notify through OnPropertyChanged with a DalneTra.PropertyChangedArgs member
    ''' instead of RaisePropertyChanged with NameOf.
    ''' </summary>
    Public Property TT_TOTAL As String Implements IRepository.TT_TOTAL
        Get
            Return _TT_TOTAL
        End Get
        Set(value As String)
            ' The two-argument shared String.Equals used throughout this file is ordinal, so it
            ' behaves the same as the StringComparison.Ordinal form used by the class's later
            ' captions.
            If String.Equals(_TT_TOTAL, value) Then Return
            _TT_TOTAL = value
            RaisePropertyChanged(NameOf(TT_TOTAL))
        End Set
    End Property

End Class
