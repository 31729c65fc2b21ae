' Holds a set of user-interface prompt texts on Repository as String properties, each paired with
' its own backing field and reachable both directly and through IRepository. Reading a property
' returns its field. Writing one first compares the new text with the stored text ordinally and
' returns at once when they match. Otherwise it stores the text, then hands a predefined entry
' from DalneTra.KnownPropertyChangedArgs to NotifyPropertyChanged. No property here reads or
' writes another's field, so callers may assign them in any order, and an unchanged value is a
' no-op.
Imports System.ComponentModel

Partial Public Class Repository
    Implements INotifyPropertyChanged
    Implements IRepository



#Region "Properties"

    ''' <summary>
    ''' The getter hands back the field as it stands, with no fallback text, trimming or lookup, so
    ''' a caller receives Nothing or "" exactly as it was stored.
    ''' </summary>
    Public Property TT_SEATED As String Implements IRepository.TT_SEATED
        Get
            Return _TT_SEATED
        End Get
        Set(value As String)
            ' Ordinal comparison matches exact characters, ignoring culture and not folding case.
            ' Changing "Seated" to "SEATED" counts as a change and raises the event, and assigning
            ' "Seated" again does not. Two texts that look the same but are encoded differently (a
            ' precomposed accented letter versus a base letter plus a combining mark) also count
            ' as a change.
            If String.Equals(_TT_SEATED, value, StringComparison.Ordinal) Then Return

            ' The field is written before the notification, so any handler that reads TT_SEATED in
            ' response to the event already sees the new text. Swapping these two lines would let
            ' bound screens redraw with the old value.
            _TT_SEATED = value
            ' The setter names this KnownPropertyChangedArgs entry directly. If the property is
            ' renamed, the entry and the IRepository member must be renamed with it, or the event
            ' will carry a name no binding listens for.
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SEATED)
        End Set
    End Property

    ''' <summary>
    ''' Reading this property never raises an event. Only the setter below notifies, and only when
    ''' the ordinal check finds a difference.
    ''' </summary>
    Public Property TT_SELECTABEVERAGEFOREACHGUEST As String Implements IRepository.TT_SELECTABEVERAGEFOREACHGUEST
        Get
            Return _TT_SELECTABEVERAGEFOREACHGUEST
        End Get
        Set(value As String)
            ' The shared String.Equals overload accepts Nothing on either side. Assigning Nothing
            ' when the field is already Nothing returns early, and so does assigning "" when it is
            ' already "". Nothing and "" are not equal, so switching between them does raise the
            ' event.
            If String.Equals(_TT_SELECTABEVERAGEFOREACHGUEST, value, StringComparison.Ordinal) Then Return

            ' The text is stored without trimming or normalising. Assigning " Select a beverage"
            ' with a leading space over "Select a beverage" is a change, so it is stored and the
            ' event fires. Reassigning the plain text afterwards fires it again.
            _TT_SELECTABEVERAGEFOREACHGUEST = value
            ' The notification fires only after the early return has been passed, so a screen gets
            ' at most one event per real change.
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTABEVERAGEFOREACHGUEST)
        End Set
    End Property

    ''' <summary>
    ''' The Implements clause maps this property onto the IRepository member of the same name. Code
    ''' holding only the interface therefore reads the same field and triggers the same notification
    ''' as code holding a Repository.
    ''' </summary>
    Public Property TT_SELECTACALLER As String Implements IRepository.TT_SELECTACALLER
        Get
            Return _TT_SELECTACALLER
        End Get
        Set(value As String)
            ' Worked case: with "Select a caller" stored, assigning "Select a caller." differs by
            ' one trailing character. The comparison is False, so the field takes the new text and
            ' one event goes out.
            If String.Equals(_TT_SELECTACALLER, value, StringComparison.Ordinal) Then Return

            _TT_SELECTACALLER = value
            ' The args entry passed here must be the one for this property. Passing a neighbour's
            ' entry would announce the wrong name while this field changes, and screens bound to
            ' this prompt would not refresh.
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTACALLER)
        End Set
    End Property

    ''' <summary>
    ''' The setter does no translation or lookup of its own. Whatever text the caller supplies is
    ''' what the getter later returns and what listeners read after the event.
    ''' </summary>
    Public Property TT_SELECTACASHDRAWER As String Implements IRepository.TT_SELECTACASHDRAWER
        Get
            Return _TT_SELECTACASHDRAWER
        End Get
        Set(value As String)
            ' String.Equals with an explicit StringComparison does not throw when either side is
            ' Nothing. If the field is still Nothing, a first non-empty assignment compares
            ' unequal, is stored and raises the event.
            If String.Equals(_TT_SELECTACASHDRAWER, value, StringComparison.Ordinal) Then Return

            _TT_SELECTACASHDRAWER = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTACASHDRAWER)
        End Set
    End Property

    ''' <summary>
    ''' Setting this property leaves every other prompt untouched. It writes one field and names one
    ''' args entry, so a listener watching a different property name gets no event from it.
    ''' </summary>
    Public Property TT_SELECTACOLOR As String Implements IRepository.TT_SELECTACOLOR
        Get
            Return _TT_SELECTACOLOR
        End Get
        Set(value As String)
            ' Because the comparison is ordinal, "Select a colour" and "Select a color" are
            ' different texts. Switching from one to the other stores the new spelling and raises
            ' the event.
            If String.Equals(_TT_SELECTACOLOR, value, StringComparison.Ordinal) Then Return

            _TT_SELECTACOLOR = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTACOLOR)
        End Set
    End Property

    Public Property TT_SELECTADEVICETOVIEWTHELOCATIONHISTORY As String Implements IRepository.TT_SELECTADEVICETOVIEWTHELOCATIONHISTORY
        Get
            Return _TT_SELECTADEVICETOVIEWTHELOCATIONHISTORY
        End Get
        Set(value As String)
            ' An assignment identical to the stored text, character for character, ends here.
            ' Repeating the same full text, however long, therefore produces no event for this
            ' prompt.
            If String.Equals(_TT_SELECTADEVICETOVIEWTHELOCATIONHISTORY, value, StringComparison.Ordinal) Then Return

            _TT_SELECTADEVICETOVIEWTHELOCATIONHISTORY = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTADEVICETOVIEWTHELOCATIONHISTORY)
        End Set
    End Property

    Public Property TT_SELECTADISCOUNT As String Implements IRepository.TT_SELECTADISCOUNT
        Get
            ' Reads have no side effects: the getter neither compares nor notifies, so a binding
            ' can read it as often as it needs.
            Return _TT_SELECTADISCOUNT
        End Get
        Set(value As String)
            ' The early return also ends the cycle a two-way binding could start by writing back
            ' the value it has just received. Without it, every write-back would raise the event
            ' again.
            If String.Equals(_TT_SELECTADISCOUNT, value, StringComparison.Ordinal) Then Return

            _TT_SELECTADISCOUNT = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTADISCOUNT)
        End Set
    End Property

    ''' <summary>
    ''' This holds prompt text as a String, not a number. Nothing here parses, validates or formats
    ''' an amount.
    ''' </summary>
    Public Property TT_SELECTAMOUNT As String Implements IRepository.TT_SELECTAMOUNT
        Get
            Return _TT_SELECTAMOUNT
        End Get
        Set(value As String)
            ' Worked case: with "Select amount" stored, assigning "Select  amount" with two spaces
            ' is unequal under the ordinal check. It is stored and notified, because spacing is
            ' never collapsed.
            If String.Equals(_TT_SELECTAMOUNT, value, StringComparison.Ordinal) Then Return

            _TT_SELECTAMOUNT = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTAMOUNT)
        End Set
    End Property

    ''' <summary>
    ''' The whole prompt is one string and no part of it is stored separately. Changing any word in
    ''' it replaces the entire field and raises one event under this name.
    ''' </summary>
    Public Property TT_SELECTANACTIONORCHANGETHETABLESTATUSBELOW As String Implements IRepository.TT_SELECTANACTIONORCHANGETHETABLESTATUSBELOW
        Get
            Return _TT_SELECTANACTIONORCHANGETHETABLESTATUSBELOW
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTANACTIONORCHANGETHETABLESTATUSBELOW, value, StringComparison.Ordinal) Then Return

            _TT_SELECTANACTIONORCHANGETHETABLESTATUSBELOW = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTANACTIONORCHANGETHETABLESTATUSBELOW)
        End Set
    End Property

    ''' <summary>
    ''' Nothing ties this prompt to the others. Each has its own field, so updating all of them
    ''' means assigning each in turn, and each raises its own event.
    ''' </summary>
    Public Property TT_SELECTASTORE As String Implements IRepository.TT_SELECTASTORE
        Get
            Return _TT_SELECTASTORE
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTASTORE, value, StringComparison.Ordinal) Then Return

            _TT_SELECTASTORE = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTASTORE)
        End Set
    End Property

    ''' <summary>
    ''' TT_SELECTAUNIQUESTATIONID and TT_SELECTTHESTATIONID are separate properties with separate
    ''' fields and separate args entries. Assigning one never updates the other, so both must be set
    ''' when both are shown.
    ''' </summary>
    Public Property TT_SELECTAUNIQUESTATIONID As String Implements IRepository.TT_SELECTAUNIQUESTATIONID
        Get
            Return _TT_SELECTAUNIQUESTATIONID
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTAUNIQUESTATIONID, value, StringComparison.Ordinal) Then Return

            _TT_SELECTAUNIQUESTATIONID = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTAUNIQUESTATIONID)
        End Set
    End Property

    ''' <summary>
    ''' As with the station prompts, TT_SELECTAUNIQUETABLETID and TT_SELECTTHETABLETID are
    ''' independent. A change to one raises an event only under its own name.
    ''' </summary>
    Public Property TT_SELECTAUNIQUETABLETID As String Implements IRepository.TT_SELECTAUNIQUETABLETID
        Get
            Return _TT_SELECTAUNIQUETABLETID
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTAUNIQUETABLETID, value, StringComparison.Ordinal) Then Return

            _TT_SELECTAUNIQUETABLETID = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTAUNIQUETABLETID)
        End Set
    End Property

    ''' <summary>
    ''' Despite the date in its name, this is a String holding display text. Nothing here parses or
    ''' formats a date, and the check compares characters, not calendar values.
    ''' </summary>
    Public Property TT_SELECTEDDATE As String Implements IRepository.TT_SELECTEDDATE
        Get
            Return _TT_SELECTEDDATE
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTEDDATE, value, StringComparison.Ordinal) Then Return

            _TT_SELECTEDDATE = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTEDDATE)
        End Set
    End Property

    Public Property TT_SELECTMODIFIERSFOR As String Implements IRepository.TT_SELECTMODIFIERSFOR
        Get
            Return _TT_SELECTMODIFIERSFOR
        End Get
        Set(value As String)
            ' Worked case: "Select modifiers for" and "Select modifiers for " differ only by the
            ' trailing space. The ordinal check counts that space, so the second assignment is
            ' stored and raises the event.
            If String.Equals(_TT_SELECTMODIFIERSFOR, value, StringComparison.Ordinal) Then Return

            _TT_SELECTMODIFIERSFOR = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTMODIFIERSFOR)
        End Set
    End Property

    ''' <summary>
    ''' A limit is named, but only text is held. The setter puts no bound on the value and accepts
    ''' any String, including Nothing.
    ''' </summary>
    Public Property TT_SELECTTHEACCOUNTLIMIT As String Implements IRepository.TT_SELECTTHEACCOUNTLIMIT
        Get
            Return _TT_SELECTTHEACCOUNTLIMIT
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEACCOUNTLIMIT, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEACCOUNTLIMIT = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEACCOUNTLIMIT)
        End Set
    End Property

    Public Property TT_SELECTTHEBIRTHDAY As String Implements IRepository.TT_SELECTTHEBIRTHDAY
        Get
            Return _TT_SELECTTHEBIRTHDAY
        End Get
        Set(value As String)
            ' Worked case: assigning "Select the birthday" over "Select the Birthday" changes one
            ' letter's case. The ordinal check reports a difference, so the event fires, and like
            ' TT_SELECTEDDATE this holds text rather than a date.
            If String.Equals(_TT_SELECTTHEBIRTHDAY, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEBIRTHDAY = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEBIRTHDAY)
        End Set
    End Property

    ''' <summary>
    ''' TT_SELECTACASHDRAWER and TT_SELECTTHECASHDRAWER are two distinct prompts, each with its own
    ''' field and event name. Neither setter copies text to the other.
    ''' </summary>
    Public Property TT_SELECTTHECASHDRAWER As String Implements IRepository.TT_SELECTTHECASHDRAWER
        Get
            Return _TT_SELECTTHECASHDRAWER
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHECASHDRAWER, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHECASHDRAWER = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHECASHDRAWER)
        End Set
    End Property

    ''' <summary>
    ''' TT_SELECTTHECATEGORY and TT_SELECTTHEMENUCATEGORY are separate. Setting one leaves the
    ''' other's text and listeners as they were.
    ''' </summary>
    Public Property TT_SELECTTHECATEGORY As String Implements IRepository.TT_SELECTTHECATEGORY
        Get
            Return _TT_SELECTTHECATEGORY
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHECATEGORY, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHECATEGORY = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHECATEGORY)
        End Set
    End Property

    ''' <summary>
    ''' Holds text only. No currency symbol or number format is applied on the way in or out.
    ''' </summary>
    Public Property TT_SELECTTHECURRENCY As String Implements IRepository.TT_SELECTTHECURRENCY
        Get
            Return _TT_SELECTTHECURRENCY
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHECURRENCY, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHECURRENCY = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHECURRENCY)
        End Set
    End Property

    ''' <summary>
    ''' TT_SELECTTHECUSTOMER and TT_SELECTTHECUSTOMERACCOUNT are matched by their full names, not by
    ''' prefix. A change to the shorter one raises only its own event.
    ''' </summary>
    Public Property TT_SELECTTHECUSTOMER As String Implements IRepository.TT_SELECTTHECUSTOMER
        Get
            Return _TT_SELECTTHECUSTOMER
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHECUSTOMER, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHECUSTOMER = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHECUSTOMER)
        End Set
    End Property

    Public Property TT_SELECTTHECUSTOMERACCOUNT As String Implements IRepository.TT_SELECTTHECUSTOMERACCOUNT
        Get
            Return _TT_SELECTTHECUSTOMERACCOUNT
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHECUSTOMERACCOUNT, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHECUSTOMERACCOUNT = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHECUSTOMERACCOUNT)
        End Set
    End Property

    Public Property TT_SELECTTHEDRAWERTOADDANEWCASHDROP As String Implements IRepository.TT_SELECTTHEDRAWERTOADDANEWCASHDROP
        Get
            Return _TT_SELECTTHEDRAWERTOADDANEWCASHDROP
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEDRAWERTOADDANEWCASHDROP, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEDRAWERTOADDANEWCASHDROP = value
            ' The field is assigned before this call. If the notification throws, the new text is
            ' already in the field, and a retry with the same text would stop at the early return.
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEDRAWERTOADDANEWCASHDROP)
        End Set
    End Property

    ''' <summary>
    ''' TT_SELECTTHEDRIVER and TT_SELECTTHEDRIVERTOTRANSFERORDER keep separate texts. Setting one
    ''' leaves the other and its listeners unaffected.
    ''' </summary>
    Public Property TT_SELECTTHEDRIVER As String Implements IRepository.TT_SELECTTHEDRIVER
        Get
            Return _TT_SELECTTHEDRIVER
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEDRIVER, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEDRIVER = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEDRIVER)
        End Set
    End Property

    Public Property TT_SELECTTHEDRIVERTOTRANSFERORDER As String Implements IRepository.TT_SELECTTHEDRIVERTOTRANSFERORDER
        Get
            Return _TT_SELECTTHEDRIVERTOTRANSFERORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEDRIVERTOTRANSFERORDER, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEDRIVERTOTRANSFERORDER = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEDRIVERTOTRANSFERORDER)
        End Set
    End Property

    Public Property TT_SELECTTHEFOLIO As String Implements IRepository.TT_SELECTTHEFOLIO
        Get
            Return _TT_SELECTTHEFOLIO
        End Get
        Set(value As String)
            ' Worked case: starting from "", assigning "Select the folio" is a change and raises
            ' the event. Assigning "" afterwards is a change again, so clearing a prompt also
            ' notifies.
            If String.Equals(_TT_SELECTTHEFOLIO, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEFOLIO = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEFOLIO)
        End Set
    End Property

    Public Property TT_SELECTTHEJOBTYPETOCLOCKIN As String Implements IRepository.TT_SELECTTHEJOBTYPETOCLOCKIN
        Get
            Return _TT_SELECTTHEJOBTYPETOCLOCKIN
        End Get
        Set(value As String)
            ' Only the exact stored text counts as equal. A text that differs from the current one
            ' in any character, punctuation included, replaces it and raises the event.
            If String.Equals(_TT_SELECTTHEJOBTYPETOCLOCKIN, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEJOBTYPETOCLOCKIN = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEJOBTYPETOCLOCKIN)
        End Set
    End Property

    Public Property TT_SELECTTHELOOKUPMETHOD As String Implements IRepository.TT_SELECTTHELOOKUPMETHOD
        Get
            Return _TT_SELECTTHELOOKUPMETHOD
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHELOOKUPMETHOD, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHELOOKUPMETHOD = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHELOOKUPMETHOD)
        End Set
    End Property

    Public Property TT_SELECTTHEMENUCATEGORY As String Implements IRepository.TT_SELECTTHEMENUCATEGORY
        Get
            Return _TT_SELECTTHEMENUCATEGORY
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEMENUCATEGORY, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEMENUCATEGORY = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEMENUCATEGORY)
        End Set
    End Property

    Public Property TT_SELECTTHENOSALEREASONTOOPENTHECASHDRAWER As String Implements IRepository.TT_SELECTTHENOSALEREASONTOOPENTHECASHDRAWER
        Get
            Return _TT_SELECTTHENOSALEREASONTOOPENTHECASHDRAWER
        End Get
        Set(value As String)
            ' Length makes no difference here. This long prompt goes through the same single
            ' comparison as the shortest one, and an identical reassignment returns without
            ' touching the field.
            If String.Equals(_TT_SELECTTHENOSALEREASONTOOPENTHECASHDRAWER, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHENOSALEREASONTOOPENTHECASHDRAWER = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHENOSALEREASONTOOPENTHECASHDRAWER)
        End Set
    End Property

    ''' <summary>
    ''' TT_SELECTTHENUMBEROFTIMESTOSPLIT and TT_SELECTTHENUMBEROFTIMESTOSPLITTHEORDER are separate
    ''' prompts with separate fields. Despite the number in the name, each holds text, and nothing
    ''' here counts or validates a split.
    ''' </summary>
    Public Property TT_SELECTTHENUMBEROFTIMESTOSPLIT As String Implements IRepository.TT_SELECTTHENUMBEROFTIMESTOSPLIT
        Get
            Return _TT_SELECTTHENUMBEROFTIMESTOSPLIT
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHENUMBEROFTIMESTOSPLIT, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHENUMBEROFTIMESTOSPLIT = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHENUMBEROFTIMESTOSPLIT)
        End Set
    End Property

    Public Property TT_SELECTTHENUMBEROFTIMESTOSPLITTHEORDER As String Implements IRepository.TT_SELECTTHENUMBEROFTIMESTOSPLITTHEORDER
        Get
            Return _TT_SELECTTHENUMBEROFTIMESTOSPLITTHEORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHENUMBEROFTIMESTOSPLITTHEORDER, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHENUMBEROFTIMESTOSPLITTHEORDER = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHENUMBEROFTIMESTOSPLITTHEORDER)
        End Set
    End Property

    ''' <summary>
    ''' TT_SELECTTHEORDER shares its start with TT_SELECTTHEORDERSTOCOMBINE and
    ''' TT_SELECTTHEORDERTYPE but nothing else. Each name maps to its own field and its own args
    ''' entry.
    ''' </summary>
    Public Property TT_SELECTTHEORDER As String Implements IRepository.TT_SELECTTHEORDER
        Get
            Return _TT_SELECTTHEORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEORDER, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEORDER = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEORDER)
        End Set
    End Property

    Public Property TT_SELECTTHEORDERSTOCOMBINE As String Implements IRepository.TT_SELECTTHEORDERSTOCOMBINE
        Get
            Return _TT_SELECTTHEORDERSTOCOMBINE
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEORDERSTOCOMBINE, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEORDERSTOCOMBINE = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEORDERSTOCOMBINE)
        End Set
    End Property

    Public Property TT_SELECTTHEORDERTYPE As String Implements IRepository.TT_SELECTTHEORDERTYPE
        Get
            Return _TT_SELECTTHEORDERTYPE
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEORDERTYPE, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEORDERTYPE = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEORDERTYPE)
        End Set
    End Property

    ''' <summary>
    ''' TT_SELECTTHEPAYMENTMETHOD and TT_SELECTTHEREFUNDMETHOD are independent prompts. Changing one
    ''' raises no event for the other.
    ''' </summary>
    Public Property TT_SELECTTHEPAYMENTMETHOD As String Implements IRepository.TT_SELECTTHEPAYMENTMETHOD
        Get
            Return _TT_SELECTTHEPAYMENTMETHOD
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEPAYMENTMETHOD, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEPAYMENTMETHOD = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEPAYMENTMETHOD)
        End Set
    End Property

    ''' <summary>
    ''' Three prompts here have REASON in their names: TT_SELECTTHEREASON,
    ''' TT_SelectTheReasonToVoidOrder and TT_SELECTTHEVOIDREASON. Each keeps its own text and raises
    ''' its own event, so assigning one does not fill in the others.
    ''' </summary>
    Public Property TT_SELECTTHEREASON As String Implements IRepository.TT_SELECTTHEREASON
        Get
            Return _TT_SELECTTHEREASON
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEREASON, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEREASON = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEREASON)
        End Set
    End Property

    ''' <summary>
    ''' Visual Basic matches identifiers without regard to case, so VB code may refer to this
    ''' property as TT_SELECTTHEREASONTOVOIDORDER. A second property differing from it only in case
    ''' could not be declared in this class.
    ''' </summary>
    Public Property TT_SelectTheReasonToVoidOrder As String Implements IRepository.TT_SelectTheReasonToVoidOrder
        Get
            Return _TT_SelectTheReasonToVoidOrder
        End Get
        Set(value As String)
            If String.Equals(_TT_SelectTheReasonToVoidOrder, value, StringComparison.Ordinal) Then Return

            _TT_SelectTheReasonToVoidOrder = value
            ' The args entry here also has the mixed-case name. It must stay in step with the
            ' property name, as noted for TT_SEATED.
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SelectTheReasonToVoidOrder)
        End Set
    End Property

    ''' <summary>
    ''' TT_SELECTTHERECIPE and TT_SELECTTHERECIPIENT are alike in name only. They share no field and
    ''' no args entry.
    ''' </summary>
    Public Property TT_SELECTTHERECIPE As String Implements IRepository.TT_SELECTTHERECIPE
        Get
            Return _TT_SELECTTHERECIPE
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHERECIPE, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHERECIPE = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHERECIPE)
        End Set
    End Property

    Public Property TT_SELECTTHERECIPIENT As String Implements IRepository.TT_SELECTTHERECIPIENT
        Get
            Return _TT_SELECTTHERECIPIENT
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHERECIPIENT, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHERECIPIENT = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHERECIPIENT)
        End Set
    End Property

    Public Property TT_SELECTTHEREFUNDMETHOD As String Implements IRepository.TT_SELECTTHEREFUNDMETHOD
        Get
            Return _TT_SELECTTHEREFUNDMETHOD
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEREFUNDMETHOD, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEREFUNDMETHOD = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEREFUNDMETHOD)
        End Set
    End Property

    Public Property TT_SELECTTHERESERVATION As String Implements IRepository.TT_SELECTTHERESERVATION
        Get
            Return _TT_SELECTTHERESERVATION
        End Get
        Set(value As String)
            ' Worked case: with "Select the reservation" stored, assigning a separately built
            ' String with the same characters still counts as equal. The ordinal check compares
            ' contents, not references, so no event is raised.
            If String.Equals(_TT_SELECTTHERESERVATION, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHERESERVATION = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHERESERVATION)
        End Set
    End Property

    ''' <summary>
    ''' TT_SELECTTHESERVERTOTRANSFER, TT_SELECTTHESERVERTOTRANSFERORDER and
    ''' TT_SELECTTHESERVERTOTRANSFERTHEORDER are three distinct properties. Each setter names its
    ''' own args entry, so the three texts can differ and each change is announced only under its
    ''' own name.
    ''' </summary>
    Public Property TT_SELECTTHESERVERTOTRANSFER As String Implements IRepository.TT_SELECTTHESERVERTOTRANSFER
        Get
            Return _TT_SELECTTHESERVERTOTRANSFER
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHESERVERTOTRANSFER, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHESERVERTOTRANSFER = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHESERVERTOTRANSFER)
        End Set
    End Property

    Public Property TT_SELECTTHESERVERTOTRANSFERORDER As String Implements IRepository.TT_SELECTTHESERVERTOTRANSFERORDER
        Get
            Return _TT_SELECTTHESERVERTOTRANSFERORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHESERVERTOTRANSFERORDER, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHESERVERTOTRANSFERORDER = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHESERVERTOTRANSFERORDER)
        End Set
    End Property

    Public Property TT_SELECTTHESERVERTOTRANSFERTHEORDER As String Implements IRepository.TT_SELECTTHESERVERTOTRANSFERTHEORDER
        Get
            Return _TT_SELECTTHESERVERTOTRANSFERTHEORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHESERVERTOTRANSFERTHEORDER, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHESERVERTOTRANSFERTHEORDER = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHESERVERTOTRANSFERTHEORDER)
        End Set
    End Property

    Public Property TT_SELECTTHESPLITMETHOD As String Implements IRepository.TT_SELECTTHESPLITMETHOD
        Get
            Return _TT_SELECTTHESPLITMETHOD
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHESPLITMETHOD, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHESPLITMETHOD = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHESPLITMETHOD)
        End Set
    End Property

    Public Property TT_SELECTTHESTATIONID As String Implements IRepository.TT_SELECTTHESTATIONID
        Get
            Return _TT_SELECTTHESTATIONID
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHESTATIONID, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHESTATIONID = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHESTATIONID)
        End Set
    End Property

    ''' <summary>
    ''' TT_SELECTTHETABLE, TT_SELECTTHETABLESTATUSFORORDER and
    ''' TT_SELECTANACTIONORCHANGETHETABLESTATUSBELOW keep separate texts. Setting one never changes
    ''' another.
    ''' </summary>
    Public Property TT_SELECTTHETABLE As String Implements IRepository.TT_SELECTTHETABLE
        Get
            Return _TT_SELECTTHETABLE
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHETABLE, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHETABLE = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHETABLE)
        End Set
    End Property

    Public Property TT_SELECTTHETABLESTATUSFORORDER As String Implements IRepository.TT_SELECTTHETABLESTATUSFORORDER
        Get
            Return _TT_SELECTTHETABLESTATUSFORORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHETABLESTATUSFORORDER, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHETABLESTATUSFORORDER = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHETABLESTATUSFORORDER)
        End Set
    End Property

    Public Property TT_SELECTTHETABLETID As String Implements IRepository.TT_SELECTTHETABLETID
        Get
            Return _TT_SELECTTHETABLETID
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHETABLETID, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHETABLETID = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHETABLETID)
        End Set
    End Property

    ''' <summary>
    ''' Holds prompt text, not a time of day. The comparison is by characters, so "Select the time"
    ''' and "Select the time:" are different values and switching between them notifies.
    ''' </summary>
    Public Property TT_SELECTTHETIME As String Implements IRepository.TT_SELECTTHETIME
        Get
            Return _TT_SELECTTHETIME
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHETIME, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHETIME = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHETIME)
        End Set
    End Property

    Public Property TT_SELECTTHEVERIFICATIONMETHOD As String Implements IRepository.TT_SELECTTHEVERIFICATIONMETHOD
        Get
            Return _TT_SELECTTHEVERIFICATIONMETHOD
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEVERIFICATIONMETHOD, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEVERIFICATIONMETHOD = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEVERIFICATIONMETHOD)
        End Set
    End Property

    Public Property TT_SELECTTHEVOIDREASON As String Implements IRepository.TT_SELECTTHEVOIDREASON
        Get
            Return _TT_SELECTTHEVOIDREASON
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTHEVOIDREASON, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTHEVOIDREASON = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTHEVOIDREASON)
        End Set
    End Property

    Public Property TT_SELECTTODAYWEATHER As String Implements IRepository.TT_SELECTTODAYWEATHER
        Get
            Return _TT_SELECTTODAYWEATHER
        End Get
        Set(value As String)
            If String.Equals(_TT_SELECTTODAYWEATHER, value, StringComparison.Ordinal) Then Return

            _TT_SELECTTODAYWEATHER = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SELECTTODAYWEATHER)
        End Set
    End Property

    Public Property TT_SENDEMAIL As String Implements IRepository.TT_SENDEMAIL
        Get
            Return _TT_SENDEMAIL
        End Get
        Set(value As String)
            ' Setting the same text twice in a row raises the event once, on the first assignment.
            ' For example, "Send" then "Send" gives one event, while "Send" then "send" gives two.
            If String.Equals(_TT_SENDEMAIL, value, StringComparison.Ordinal) Then Return

            _TT_SENDEMAIL = value
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SENDEMAIL)
        End Set
    End Property

    Public Property TT_SENDER As String Implements IRepository.TT_SENDER
        Get
            Return _TT_SENDER
        End Get
        Set(value As String)
            If String.Equals(_TT_SENDER, value, StringComparison.Ordinal) Then Return

            ' As everywhere in this region, the store precedes the notification, and the early
            ' return above means an unchanged value never reaches this line.
            _TT_SENDER = value
            ' A new prompt added after this one needs the same three steps in the same order: the
            ' ordinal check, the store, then NotifyPropertyChanged with an args entry of its own
            ' name.
            NotifyPropertyChanged(DalneTra.KnownPropertyChangedArgs.TT_SENDER)
        End Set
    End Property

#End Region


End Class
