' Keeps a set of display texts as string properties of the repository, each with its own backing
' field, and tells data-bound listeners when one of them changes. Values come in through the
' setters, from code holding either the Repository or its IRepository view, and land in the field.
' They leave through the getter when a binding re-reads the property named in a PropertyChanged
' event. The properties share no fields with one another, and nothing requires them to be assigned
' in a given order. The only ordering that matters is inside each setter, where the check runs
' before the write and the write runs before the notification.
Imports System.ComponentModel

Partial Public Class Repository
    Implements IRepository, INotifyPropertyChanged

    ''' <summary>
    ''' Every property below repeats the same three steps in the same order: compare, store, notify.
    ''' Each one raises a change only under its own name. Setting one text never refreshes screens
    ''' bound to a different one, so switching the whole wording means assigning every property in
    ''' turn. A new text needs its own field, its own property and its own entry among the names
    ''' raised, all spelled alike.
    ''' </summary>
    Public Property TT_CLICKSAVEIFTHISISANEWLOYALTYCARD As String Implements IRepository.TT_CLICKSAVEIFTHISISANEWLOYALTYCARD
        Get
            ' The getter does no lookup and supplies no fallback. It returns the field exactly as
            ' the last successful assignment left it, whether that is Nothing, an empty string or
            ' any other text, with no formatting applied on the way out.
            Return _TT_CLICKSAVEIFTHISISANEWLOYALTYCARD
        End Get
        Set(ByVal value As String)
            ' The static String.Equals overload with StringComparison.Ordinal compares the strings
            ' code unit by code unit. So "Close" and "CLOSE" count as different and raise a
            ' change, and so do two spellings that look alike but use different code units. It
            ' accepts Nothing on either side without throwing. Nothing against Nothing returns
            ' early, but Nothing against "" is unequal, so the first assignment of an empty text
            ' still notifies.
            If String.Equals(_TT_CLICKSAVEIFTHISISANEWLOYALTYCARD, value, StringComparison.Ordinal) Then Return
            ' The field is written before the event is raised, so a handler that reads this
            ' property back already sees the new text. This order also stops re-entry: a handler
            ' that sets the same value again meets the equality check above and returns without
            ' raising a second event.
            _TT_CLICKSAVEIFTHISISANEWLOYALTYCARD = value
            ' Listeners get the name from DalneTra.RepositoryPropertyNames, not from a literal
            ' here. Bindings match on that string, so it has to equal the property name exactly. A
            ' screen whose binding path differs from the name raised keeps showing the old text.
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CLICKSAVEIFTHISISANEWLOYALTYCARD)
        End Set
    End Property
    ''' <summary>
    ''' Code that holds only an IRepository reference reaches this same getter and setter through
    ''' the Implements clause. An assignment made that way runs the same equality check and raises
    ''' the same event as one made through the Repository type itself.
    ''' </summary>
    Public Property TT_CLICKSUBMITTOCONTINUEORCANCELTORETURN As String Implements IRepository.TT_CLICKSUBMITTOCONTINUEORCANCELTORETURN
        Get
            Return _TT_CLICKSUBMITTOCONTINUEORCANCELTORETURN
        End Get
        Set(ByVal value As String)
            ' Worked case: with "Submit" stored, assigning "Submit" again returns here. Assigning
            ' "Submit " with a trailing space goes on and raises an event, because the value is
            ' compared as given, with no trimming or other clean-up first.
            If String.Equals(_TT_CLICKSUBMITTOCONTINUEORCANCELTORETURN, value, StringComparison.Ordinal) Then Return
            ' Because the write comes before the notification, an exception thrown out of
            ' OnPropertyChanged reaches the caller with the new text already stored. A retry with
            ' the same text then stops at the check above and raises nothing.
            _TT_CLICKSUBMITTOCONTINUEORCANCELTORETURN = value
            ' The assignment statement that called this setter finishes only after
            ' OnPropertyChanged has returned. Whatever that call sets off therefore runs before
            ' the caller's next statement.
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CLICKSUBMITTOCONTINUEORCANCELTORETURN)
        End Set
    End Property
    Public Property TT_CLICKTOSAVE As String Implements IRepository.TT_CLICKTOSAVE
        Get
            ' A binding that receives a change under this property's name reads the text back
            ' through this getter. The displayed wording therefore comes from this field alone, as
            ' it stands at the moment of that read.
            Return _TT_CLICKTOSAVE
        End Get
        Set(ByVal value As String)
            ' Worked case for switching the whole wording: suppose the new set differs from the
            ' old one in only 3 of its texts. Assigning every property in turn then raises exactly
            ' 3 events, since each unchanged text returns at its own check.
            If String.Equals(_TT_CLICKTOSAVE, value, StringComparison.Ordinal) Then Return
            _TT_CLICKTOSAVE = value
            ' Each setter has to pass the constant that matches its own property. If a neighbour's
            ' constant were passed here, screens bound to that neighbour would re-read an
            ' unchanged text, while screens bound to TT_CLICKTOSAVE kept the old one.
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CLICKTOSAVE)
        End Set
    End Property
    Public Property TT_CLOCKEDINAT As String Implements IRepository.TT_CLOCKEDINAT
        Get
            Return _TT_CLOCKEDINAT
        End Get
        Set(ByVal value As String)
            ' StringComparison.Ordinal does not depend on the current culture, so this check gives
            ' the same answer on every machine and thread. Two texts that a culture-aware or
            ' case-insensitive comparison would call equal can still count as a change here.
            If String.Equals(_TT_CLOCKEDINAT, value, StringComparison.Ordinal) Then Return
            _TT_CLOCKEDINAT = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CLOCKEDINAT)
        End Set
    End Property
    Public Property TT_CLOCKEDINSINCE As String Implements IRepository.TT_CLOCKEDINSINCE
        Get
            Return _TT_CLOCKEDINSINCE
        End Get
        Set(ByVal value As String)
            ' Reapplying the same stored wording, for example on every screen load, costs one
            ' comparison per property and raises nothing. Listeners therefore hear only about
            ' texts that differ from what they last read.
            If String.Equals(_TT_CLOCKEDINSINCE, value, StringComparison.Ordinal) Then Return
            _TT_CLOCKEDINSINCE = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CLOCKEDINSINCE)
        End Set
    End Property
    Public Property TT_CLOCKEDOUTAT As String Implements IRepository.TT_CLOCKEDOUTAT
        Get
            Return _TT_CLOCKEDOUTAT
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CLOCKEDOUTAT, value, StringComparison.Ordinal) Then Return
            ' The previous text is overwritten here and this setter keeps no copy of it. A
            ' listener that needs the old wording must have saved it before the event arrives,
            ' because the getter can only return the new one.
            _TT_CLOCKEDOUTAT = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CLOCKEDOUTAT)
        End Set
    End Property
    ''' <summary>
    ''' TT_CLOCKIN and TT_CLOCKOUT are separate texts with separate names. Updating one leaves
    ''' screens bound to the other showing their old wording.
    ''' </summary>
    Public Property TT_CLOCKIN As String Implements IRepository.TT_CLOCKIN
        Get
            ' Reading this property never raises an event. Only the setter notifies, and only when
            ' the text differs from the stored one.
            Return _TT_CLOCKIN
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CLOCKIN, value, StringComparison.Ordinal) Then Return
            _TT_CLOCKIN = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CLOCKIN)
        End Set
    End Property
    Public Property TT_CLOCKOUT As String Implements IRepository.TT_CLOCKOUT
        Get
            Return _TT_CLOCKOUT
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CLOCKOUT, value, StringComparison.Ordinal) Then Return
            _TT_CLOCKOUT = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CLOCKOUT)
        End Set
    End Property
    Public Property TT_CLOCKOUTATENDOFSHIFT As String Implements IRepository.TT_CLOCKOUTATENDOFSHIFT
        Get
            Return _TT_CLOCKOUTATENDOFSHIFT
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CLOCKOUTATENDOFSHIFT, value, StringComparison.Ordinal) Then Return
            _TT_CLOCKOUTATENDOFSHIFT = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CLOCKOUTATENDOFSHIFT)
        End Set
    End Property
    Public Property TT_CLOSE As String Implements IRepository.TT_CLOSE
        Get
            Return _TT_CLOSE
        End Get
        Set(ByVal value As String)
            ' The early Return ends the setter with no other effect: nothing is written and
            ' nothing is raised. A skipped assignment leaves the object exactly as it was before
            ' the call.
            If String.Equals(_TT_CLOSE, value, StringComparison.Ordinal) Then Return
            _TT_CLOSE = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CLOSE)
        End Set
    End Property
    Public Property TT_CLOSEZENRAREX As String Implements IRepository.TT_CLOSEZENRAREX
        Get
            Return _TT_CLOSEZENRAREX
        End Get
        Set(ByVal value As String)
            ' Assigning the empty string over a stored text fails the equality check, so the empty
            ' string is written and an event is raised. After that the getter returns the empty
            ' string, not Nothing.
            If String.Equals(_TT_CLOSEZENRAREX, value, StringComparison.Ordinal) Then Return
            _TT_CLOSEZENRAREX = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CLOSEZENRAREX)
        End Set
    End Property
    Public Property TT_CLOSETAB As String Implements IRepository.TT_CLOSETAB
        Get
            Return _TT_CLOSETAB
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CLOSETAB, value, StringComparison.Ordinal) Then Return
            _TT_CLOSETAB = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CLOSETAB)
        End Set
    End Property
    Public Property TT_CLOUDSERVICECONNECTIONERROR As String Implements IRepository.TT_CLOUDSERVICECONNECTIONERROR
        Get
            Return _TT_CLOUDSERVICECONNECTIONERROR
        End Get
        Set(ByVal value As String)
            ' Setting the same error wording a second time raises no event. A screen that has to
            ' show a repeated connection error again cannot use this property change as its
            ' trigger; only a different string fires it.
            If String.Equals(_TT_CLOUDSERVICECONNECTIONERROR, value, StringComparison.Ordinal) Then Return
            _TT_CLOUDSERVICECONNECTIONERROR = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CLOUDSERVICECONNECTIONERROR)
        End Set
    End Property
    Public Property TT_COIN As String Implements IRepository.TT_COIN
        Get
            Return _TT_COIN
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_COIN, value, StringComparison.Ordinal) Then Return
            _TT_COIN = value
            ' Each setter notifies before it returns. When several texts are assigned one after
            ' another, their events therefore arrive in that same order, one for each property
            ' whose text changed.
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_COIN)
        End Set
    End Property
    Public Property TT_COLD As String Implements IRepository.TT_COLD
        Get
            Return _TT_COLD
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_COLD, value, StringComparison.Ordinal) Then Return
            ' When the check finds the strings equal, the field is not rewritten. The stored
            ' instance stays the one assigned earlier, even if the caller passed a different
            ' String object with the same characters.
            _TT_COLD = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_COLD)
        End Set
    End Property
    Public Property TT_COMBINE As String Implements IRepository.TT_COMBINE
        Get
            Return _TT_COMBINE
        End Get
        Set(ByVal value As String)
            ' Each call to this setter raises at most one event. It raises none when the check
            ' returns early, and exactly one when the text changed and the call gets past the
            ' write.
            If String.Equals(_TT_COMBINE, value, StringComparison.Ordinal) Then Return
            _TT_COMBINE = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_COMBINE)
        End Set
    End Property
    ''' <summary>
    ''' TT_COMP, TT_COMPITEM and TT_COMPORDER each notify only under their own name. Giving two of
    ''' them the same text still raises two separate events, one per property.
    ''' </summary>
    Public Property TT_COMP As String Implements IRepository.TT_COMP
        Get
            Return _TT_COMP
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_COMP, value, StringComparison.Ordinal) Then Return
            _TT_COMP = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_COMP)
        End Set
    End Property
    Public Property TT_COMPITEM As String Implements IRepository.TT_COMPITEM
        Get
            Return _TT_COMPITEM
        End Get
        Set(ByVal value As String)
            ' Worked case: with Nothing stored, assigning "x" raises once, assigning "x" again
            ' returns here, and assigning "y" raises a second time. That makes three assignments
            ' and two events.
            If String.Equals(_TT_COMPITEM, value, StringComparison.Ordinal) Then Return
            _TT_COMPITEM = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_COMPITEM)
        End Set
    End Property
    Public Property TT_COMPORDER As String Implements IRepository.TT_COMPORDER
        Get
            Return _TT_COMPORDER
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_COMPORDER, value, StringComparison.Ordinal) Then Return
            ' Worked case for a language switch: if TT_COMPORDER reads the same in the old and the
            ' new wording, this check returns and no event is raised. Screens bound to it keep a
            ' text that is already correct.
            _TT_COMPORDER = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_COMPORDER)
        End Set
    End Property
    Public Property TT_COMPORDERCONFIRMATIONMESSAGE As String Implements IRepository.TT_COMPORDERCONFIRMATIONMESSAGE
        Get
            Return _TT_COMPORDERCONFIRMATIONMESSAGE
        End Get
        Set(ByVal value As String)
            ' Ordinal equality needs the same length. A message that differs from the stored one
            ' only by an added trailing period therefore always counts as a change, however long
            ' the rest of the text is.
            If String.Equals(_TT_COMPORDERCONFIRMATIONMESSAGE, value, StringComparison.Ordinal) Then Return
            _TT_COMPORDERCONFIRMATIONMESSAGE = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_COMPORDERCONFIRMATIONMESSAGE)
        End Set
    End Property
    Public Property TT_COMPOSE As String Implements IRepository.TT_COMPOSE
        Get
            Return _TT_COMPOSE
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_COMPOSE, value, StringComparison.Ordinal) Then Return
            _TT_COMPOSE = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_COMPOSE)
        End Set
    End Property
    Public Property TT_COMPSBYITEMTYPE As String Implements IRepository.TT_COMPSBYITEMTYPE
        Get
            Return _TT_COMPSBYITEMTYPE
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_COMPSBYITEMTYPE, value, StringComparison.Ordinal) Then Return
            _TT_COMPSBYITEMTYPE = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_COMPSBYITEMTYPE)
        End Set
    End Property
    ''' <summary>
    ''' TT_CONFIRM, TT_CONFIRMATION and TT_CONFIRMED are independent. Equal strings in two of them
    ''' do not link them; each setter compares only against its own field.
    ''' </summary>
    Public Property TT_CONFIRM As String Implements IRepository.TT_CONFIRM
        Get
            Return _TT_CONFIRM
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CONFIRM, value, StringComparison.Ordinal) Then Return
            _TT_CONFIRM = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CONFIRM)
        End Set
    End Property
    Public Property TT_CONFIRMATION As String Implements IRepository.TT_CONFIRMATION
        Get
            Return _TT_CONFIRMATION
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CONFIRMATION, value, StringComparison.Ordinal) Then Return
            _TT_CONFIRMATION = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CONFIRMATION)
        End Set
    End Property
    Public Property TT_CONFIRMED As String Implements IRepository.TT_CONFIRMED
        Get
            Return _TT_CONFIRMED
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CONFIRMED, value, StringComparison.Ordinal) Then Return
            _TT_CONFIRMED = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CONFIRMED)
        End Set
    End Property
    Public Property TT_CONFIRMMESSAGEDELETE As String Implements IRepository.TT_CONFIRMMESSAGEDELETE
        Get
            Return _TT_CONFIRMMESSAGEDELETE
        End Get
        Set(ByVal value As String)
            ' As with every property here, assigning the identical message again is silent. A
            ' changed message, including a change in letter case only, raises the event under this
            ' name alone.
            If String.Equals(_TT_CONFIRMMESSAGEDELETE, value, StringComparison.Ordinal) Then Return
            _TT_CONFIRMMESSAGEDELETE = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CONFIRMMESSAGEDELETE)
        End Set
    End Property
    Public Property TT_CONFIRMTRANSACTIONDETAILSTOPROCEED As String Implements IRepository.TT_CONFIRMTRANSACTIONDETAILSTOPROCEED
        Get
            Return _TT_CONFIRMTRANSACTIONDETAILSTOPROCEED
        End Get
        Set(ByVal value As String)
            ' If a handler for another property's change assigns this property, this event is
            ' raised from inside that handler, before the outer setter has returned. Listeners can
            ' therefore see one change notification nested inside another.
            If String.Equals(_TT_CONFIRMTRANSACTIONDETAILSTOPROCEED, value, StringComparison.Ordinal) Then Return
            _TT_CONFIRMTRANSACTIONDETAILSTOPROCEED = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CONFIRMTRANSACTIONDETAILSTOPROCEED)
        End Set
    End Property
    ''' <summary>
    ''' TT_CONTINUE and TT_CONTINUEBUTTON hold separate texts. Copying one into the other refreshes
    ''' only the screens bound to the property that was assigned.
    ''' </summary>
    Public Property TT_CONTINUE As String Implements IRepository.TT_CONTINUE
        Get
            Return _TT_CONTINUE
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CONTINUE, value, StringComparison.Ordinal) Then Return
            _TT_CONTINUE = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CONTINUE)
        End Set
    End Property
    Public Property TT_CONTINUEBUTTON As String Implements IRepository.TT_CONTINUEBUTTON
        Get
            Return _TT_CONTINUEBUTTON
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CONTINUEBUTTON, value, StringComparison.Ordinal) Then Return
            _TT_CONTINUEBUTTON = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CONTINUEBUTTON)
        End Set
    End Property
    ''' <summary>
    ''' This name uses mixed case, unlike its neighbours. The name raised in the setter has to keep
    ''' exactly the same casing as the property for bound screens to refresh.
    ''' </summary>
    Public Property TT_ConvertedToRegularOrder As String Implements IRepository.TT_ConvertedToRegularOrder
        Get
            Return _TT_ConvertedToRegularOrder
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ConvertedToRegularOrder, value, StringComparison.Ordinal) Then Return
            _TT_ConvertedToRegularOrder = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_ConvertedToRegularOrder)
        End Set
    End Property
    Public Property TT_COUNT As String Implements IRepository.TT_COUNT
        Get
            Return _TT_COUNT
        End Get
        Set(ByVal value As String)
            ' Line endings count like any other character. A text with CR LF and the same text
            ' with LF alone differ ordinally, so swapping one for the other raises an event even
            ' though a screen may look unchanged.
            If String.Equals(_TT_COUNT, value, StringComparison.Ordinal) Then Return
            _TT_COUNT = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_COUNT)
        End Set
    End Property
    Public Property TT_COUNTDRAWER As String Implements IRepository.TT_COUNTDRAWER
        Get
            Return _TT_COUNTDRAWER
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_COUNTDRAWER, value, StringComparison.Ordinal) Then Return
            _TT_COUNTDRAWER = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_COUNTDRAWER)
        End Set
    End Property
    Public Property TT_CREDIT As String Implements IRepository.TT_CREDIT
        Get
            Return _TT_CREDIT
        End Get
        Set(ByVal value As String)
            ' A single space and the empty string are different values here. Replacing "" with " "
            ' raises an event, and so does the reverse.
            If String.Equals(_TT_CREDIT, value, StringComparison.Ordinal) Then Return
            _TT_CREDIT = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CREDIT)
        End Set
    End Property
    Public Property TT_CREDITCARDFEES As String Implements IRepository.TT_CREDITCARDFEES
        Get
            Return _TT_CREDITCARDFEES
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CREDITCARDFEES, value, StringComparison.Ordinal) Then Return
            _TT_CREDITCARDFEES = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CREDITCARDFEES)
        End Set
    End Property
    Public Property TT_CREDITCARDS As String Implements IRepository.TT_CREDITCARDS
        Get
            Return _TT_CREDITCARDS
        End Get
        Set(ByVal value As String)
            ' Worked case: assigning TT_CREDITCARDS to itself reads the field through the getter
            ' and hands the same string back. The check therefore always returns early and no
            ' event is raised.
            If String.Equals(_TT_CREDITCARDS, value, StringComparison.Ordinal) Then Return
            _TT_CREDITCARDS = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CREDITCARDS)
        End Set
    End Property
    Public Property TT_CREDITCARDTIPSREPORT As String Implements IRepository.TT_CREDITCARDTIPSREPORT
        Get
            Return _TT_CREDITCARDTIPSREPORT
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CREDITCARDTIPSREPORT, value, StringComparison.Ordinal) Then Return
            _TT_CREDITCARDTIPSREPORT = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CREDITCARDTIPSREPORT)
        End Set
    End Property
    Public Property TT_CREDITCARDTOTALS As String Implements IRepository.TT_CREDITCARDTOTALS
        Get
            Return _TT_CREDITCARDTOTALS
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CREDITCARDTOTALS, value, StringComparison.Ordinal) Then Return
            _TT_CREDITCARDTOTALS = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CREDITCARDTOTALS)
        End Set
    End Property
    Public Property TT_CREDITCARDTRANSACTIONS As String Implements IRepository.TT_CREDITCARDTRANSACTIONS
        Get
            Return _TT_CREDITCARDTRANSACTIONS
        End Get
        Set(ByVal value As String)
            ' Swapping the texts of TT_CREDITCARDTOTALS and this property through a temporary
            ' variable raises two events, one under each name. Each setter sees a value that
            ' differs from its own field.
            If String.Equals(_TT_CREDITCARDTRANSACTIONS, value, StringComparison.Ordinal) Then Return
            _TT_CREDITCARDTRANSACTIONS = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CREDITCARDTRANSACTIONS)
        End Set
    End Property
    ''' <summary>
    ''' Assigning Nothing here after a text has been set counts as a change, because Nothing and a
    ''' non-empty string are unequal under the ordinal check. Bound screens are then told to redraw
    ''' with Nothing.
    ''' </summary>
    Public Property TT_CURRENCY As String Implements IRepository.TT_CURRENCY
        Get
            Return _TT_CURRENCY
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CURRENCY, value, StringComparison.Ordinal) Then Return
            _TT_CURRENCY = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CURRENCY)
        End Set
    End Property
    Public Property TT_CURRENTBUSINESSDAYTRANSACTIONS As String Implements IRepository.TT_CURRENTBUSINESSDAYTRANSACTIONS
        Get
            Return _TT_CURRENTBUSINESSDAYTRANSACTIONS
        End Get
        Set(ByVal value As String)
            ' Within this setter, a changed field is always followed by a call to
            ' OnPropertyChanged. There is no branch between the write and the call that could skip
            ' it.
            If String.Equals(_TT_CURRENTBUSINESSDAYTRANSACTIONS, value, StringComparison.Ordinal) Then Return
            _TT_CURRENTBUSINESSDAYTRANSACTIONS = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CURRENTBUSINESSDAYTRANSACTIONS)
        End Set
    End Property
    Public Property TT_CURRENTDAYALLPOSSTATIONS As String Implements IRepository.TT_CURRENTDAYALLPOSSTATIONS
        Get
            Return _TT_CURRENTDAYALLPOSSTATIONS
        End Get
        Set(ByVal value As String)
            ' Nothing here batches or holds back notifications. Every change is reported as soon
            ' as it is stored, so assigning many texts in a row raises one event per changed
            ' property rather than one at the end.
            If String.Equals(_TT_CURRENTDAYALLPOSSTATIONS, value, StringComparison.Ordinal) Then Return
            _TT_CURRENTDAYALLPOSSTATIONS = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CURRENTDAYALLPOSSTATIONS)
        End Set
    End Property
    Public Property TT_CURRENTDEPOSITS As String Implements IRepository.TT_CURRENTDEPOSITS
        Get
            Return _TT_CURRENTDEPOSITS
        End Get
        Set(ByVal value As String)
            ' The check, the write and the notification all run on whichever thread calls this
            ' setter. The setter does not hand work to another thread before calling
            ' OnPropertyChanged.
            If String.Equals(_TT_CURRENTDEPOSITS, value, StringComparison.Ordinal) Then Return
            _TT_CURRENTDEPOSITS = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CURRENTDEPOSITS)
        End Set
    End Property
    Public Property TT_CURRENTDISCOUNT As String Implements IRepository.TT_CURRENTDISCOUNT
        Get
            Return _TT_CURRENTDISCOUNT
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CURRENTDISCOUNT, value, StringComparison.Ordinal) Then Return
            _TT_CURRENTDISCOUNT = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CURRENTDISCOUNT)
        End Set
    End Property
    Public Property TT_CURRENTLIABILTIES As String Implements IRepository.TT_CURRENTLIABILTIES
        Get
            Return _TT_CURRENTLIABILTIES
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CURRENTLIABILTIES, value, StringComparison.Ordinal) Then Return
            _TT_CURRENTLIABILTIES = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CURRENTLIABILTIES)
        End Set
    End Property
    Public Property TT_CURRENTLINEITEMDISCOUNTFOR As String Implements IRepository.TT_CURRENTLINEITEMDISCOUNTFOR
        Get
            Return _TT_CURRENTLINEITEMDISCOUNTFOR
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CURRENTLINEITEMDISCOUNTFOR, value, StringComparison.Ordinal) Then Return
            _TT_CURRENTLINEITEMDISCOUNTFOR = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CURRENTLINEITEMDISCOUNTFOR)
        End Set
    End Property
    Public Property TT_CURRENTLOCATION As String Implements IRepository.TT_CURRENTLOCATION
        Get
            Return _TT_CURRENTLOCATION
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CURRENTLOCATION, value, StringComparison.Ordinal) Then Return
            _TT_CURRENTLOCATION = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CURRENTLOCATION)
        End Set
    End Property
    Public Property TT_CURRENTORDERDISCOUNTS As String Implements IRepository.TT_CURRENTORDERDISCOUNTS
        Get
            Return _TT_CURRENTORDERDISCOUNTS
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CURRENTORDERDISCOUNTS, value, StringComparison.Ordinal) Then Return
            _TT_CURRENTORDERDISCOUNTS = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CURRENTORDERDISCOUNTS)
        End Set
    End Property
    Public Property TT_CURRENTPRICE As String Implements IRepository.TT_CURRENTPRICE
        Get
            Return _TT_CURRENTPRICE
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CURRENTPRICE, value, StringComparison.Ordinal) Then Return
            _TT_CURRENTPRICE = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CURRENTPRICE)
        End Set
    End Property
    Public Property TT_CURRENTQUANTITY As String Implements IRepository.TT_CURRENTQUANTITY
        Get
            Return _TT_CURRENTQUANTITY
        End Get
        Set(ByVal value As String)
            ' Worked case: with "a" stored, assigning "b" and then "a" again raises two events,
            ' even though the text ends where it started. The check compares only with the current
            ' field, not with any earlier value.
            If String.Equals(_TT_CURRENTQUANTITY, value, StringComparison.Ordinal) Then Return
            _TT_CURRENTQUANTITY = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CURRENTQUANTITY)
        End Set
    End Property
    Public Property TT_CURRENTSELECTION As String Implements IRepository.TT_CURRENTSELECTION
        Get
            Return _TT_CURRENTSELECTION
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CURRENTSELECTION, value, StringComparison.Ordinal) Then Return
            _TT_CURRENTSELECTION = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CURRENTSELECTION)
        End Set
    End Property
    Public Property TT_CURRENTSTATUS As String Implements IRepository.TT_CURRENTSTATUS
        Get
            Return _TT_CURRENTSTATUS
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CURRENTSTATUS, value, StringComparison.Ordinal) Then Return
            _TT_CURRENTSTATUS = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CURRENTSTATUS)
        End Set
    End Property
    Public Property TT_CUSTOMER As String Implements IRepository.TT_CUSTOMER
        Get
            Return _TT_CUSTOMER
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CUSTOMER, value, StringComparison.Ordinal) Then Return
            _TT_CUSTOMER = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CUSTOMER)
        End Set
    End Property
    Public Property TT_CUSTOMERACCOUNT As String Implements IRepository.TT_CUSTOMERACCOUNT
        Get
            Return _TT_CUSTOMERACCOUNT
        End Get
        Set(ByVal value As String)
            ' The setter places no limit on length and does not inspect the content. Whatever
            ' string arrives, from one character to a long paragraph, is stored and announced as
            ' it is.
            If String.Equals(_TT_CUSTOMERACCOUNT, value, StringComparison.Ordinal) Then Return
            _TT_CUSTOMERACCOUNT = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CUSTOMERACCOUNT)
        End Set
    End Property
    Public Property TT_CUSTOMERACCOUNTBARCODE As String Implements IRepository.TT_CUSTOMERACCOUNTBARCODE
        Get
            Return _TT_CUSTOMERACCOUNTBARCODE
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CUSTOMERACCOUNTBARCODE, value, StringComparison.Ordinal) Then Return
            _TT_CUSTOMERACCOUNTBARCODE = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CUSTOMERACCOUNTBARCODE)
        End Set
    End Property
    ''' <summary>
    ''' This text and TT_CUSTOMERACCOUNTBARCODE are stored and raised apart. Changing one does not
    ''' redraw a label bound to the other.
    ''' </summary>
    Public Property TT_CUSTOMERACCOUNTBARCODEDESCRIPTION As String Implements IRepository.TT_CUSTOMERACCOUNTBARCODEDESCRIPTION
        Get
            Return _TT_CUSTOMERACCOUNTBARCODEDESCRIPTION
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CUSTOMERACCOUNTBARCODEDESCRIPTION, value, StringComparison.Ordinal) Then Return
            _TT_CUSTOMERACCOUNTBARCODEDESCRIPTION = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CUSTOMERACCOUNTBARCODEDESCRIPTION)
        End Set
    End Property
    Public Property TT_CUSTOMERACCOUNTPAYMENT As String Implements IRepository.TT_CUSTOMERACCOUNTPAYMENT
        Get
            Return _TT_CUSTOMERACCOUNTPAYMENT
        End Get
        Set(ByVal value As String)
            ' Worked case: with Nothing stored, assigning Nothing returns here and listeners are
            ' not told anything. A screen bound to this name is not redrawn until the first real
            ' text arrives.
            If String.Equals(_TT_CUSTOMERACCOUNTPAYMENT, value, StringComparison.Ordinal) Then Return
            _TT_CUSTOMERACCOUNTPAYMENT = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CUSTOMERACCOUNTPAYMENT)
        End Set
    End Property
    Public Property TT_CUSTOMERACCOUNTSTATUS As String Implements IRepository.TT_CUSTOMERACCOUNTSTATUS
        Get
            Return _TT_CUSTOMERACCOUNTSTATUS
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CUSTOMERACCOUNTSTATUS, value, StringComparison.Ordinal) Then Return
            _TT_CUSTOMERACCOUNTSTATUS = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CUSTOMERACCOUNTSTATUS)
        End Set
    End Property
    Public Property TT_CUSTOMERACCOUNTSUMMARY As String Implements IRepository.TT_CUSTOMERACCOUNTSUMMARY
        Get
            Return _TT_CUSTOMERACCOUNTSUMMARY
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_CUSTOMERACCOUNTSUMMARY, value, StringComparison.Ordinal) Then Return
            _TT_CUSTOMERACCOUNTSUMMARY = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CUSTOMERACCOUNTSUMMARY)
        End Set
    End Property
    Public Property TT_CUSTOMERACCOUNTTRANSACTION As String Implements IRepository.TT_CUSTOMERACCOUNTTRANSACTION
        Get
            Return _TT_CUSTOMERACCOUNTTRANSACTION
        End Get
        Set(ByVal value As String)
            ' The setter returns nothing, so a caller cannot tell from the call alone whether the
            ' value was new. Only a listener on this name sees the difference between an early
            ' return and a stored change.
            If String.Equals(_TT_CUSTOMERACCOUNTTRANSACTION, value, StringComparison.Ordinal) Then Return
            _TT_CUSTOMERACCOUNTTRANSACTION = value
            OnPropertyChanged(DalneTra.RepositoryPropertyNames.TT_CUSTOMERACCOUNTTRANSACTION)
        End Set
    End Property

End Class
