' Holds a set of display strings, one per property, each implementing the matching IRepository
' member and reporting changes by name through OnPropertyChanged. Every property follows one
' pattern. The getter returns its backing field untouched, and the setter compares the incoming
' text ordinally with the stored text, leaves at once when they match, and otherwise stores the
' text and then reports the property's name. The properties are independent of one another, share
' no state beyond OnPropertyChanged, and need no particular order of assignment. Writing a backing
' field directly instead of through its property changes what the getter returns without any
' notification.
Imports LormeTia
Imports System.Data.SqlTypes
Imports System.ComponentModel
Imports MobileEntities
Imports System.Runtime.CompilerServices

Partial Public Class Repository
    Implements INotifyPropertyChanged
    Implements IRepository
#Region "Irepository Translations"

    ''' <summary>
    ''' Setting a label through IRepository runs this same setter, because Implements maps the
    ''' interface member onto it. Code that holds only the interface still triggers notifications.
    ''' </summary>
    Public Property TT_ACCOUNTID As String Implements IRepository.TT_ACCOUNTID
        Get
            ' The getter applies no fallback, default or lookup. It returns exactly what the last
            ' stored assignment left in the field, so a label never assigned yields the field's
            ' initial value, and callers that format it must cope with Nothing if that is what was
            ' stored.
            Return _TT_ACCOUNTID
        End Get
        Set(value As String)
            ' Ordinal comparison ignores culture and keeps case, so a new translation that differs
            ' only in letter case or accents still counts as a change and reaches bound screens.
            If String.Equals(_TT_ACCOUNTID, value, StringComparison.Ordinal) Then
                ' Leaving here skips both the assignment and the notification, so reapplying the
                ' current language does not refresh every bound label.
                Exit Property
            End If
            ' The field is written before the notification so that a handler reading TT_ACCOUNTID
            ' inside the change callback sees the new text, not the old one.
            _TT_ACCOUNTID = value
            ' NameOf ties the reported name to the property, so a rename changes both together. A
            ' binding path written as plain text elsewhere does not follow the rename and has to
            ' be updated by hand.
            OnPropertyChanged(NameOf(TT_ACCOUNTID))
        End Set
    End Property

    ''' <summary>
    ''' Implements requires this property's type and accessors to match
    ''' IRepository.TT_ACCOUNTSTATUS. Making it ReadOnly or changing it from String stops the class
    ''' from satisfying the interface, and it no longer compiles.
    ''' </summary>
    Public Property TT_ACCOUNTSTATUS As String Implements IRepository.TT_ACCOUNTSTATUS
        Get
            Return _TT_ACCOUNTSTATUS
        End Get
        Set(value As String)
            ' String.Equals tells Nothing apart from an empty string, so moving a label from unset
            ' to "" raises a change. VB's = operator treats Nothing and "" as equal, so using it
            ' here would suppress that notification.
            If String.Equals(_TT_ACCOUNTSTATUS, value, StringComparison.Ordinal) Then
                ' String.Equals returns True when both arguments are Nothing, so assigning Nothing
                ' to a label that already holds Nothing ends here and raises nothing.
                Exit Property
            End If
            _TT_ACCOUNTSTATUS = value
            ' A language switch raises one notification per label whose text actually changes. If
            ' 60 labels are reassigned and 5 read the same in both languages, 55 notifications
            ' fire.
            OnPropertyChanged(NameOf(TT_ACCOUNTSTATUS))
        End Set
    End Property

    Public Property TT_ACCRUED As String Implements IRepository.TT_ACCRUED
        Get
            ' Strings are immutable, so handing out the stored reference cannot let a caller alter
            ' the text; only the setter can replace it.
            Return _TT_ACCRUED
        End Get
        Set(value As String)
            ' Worked example: with the field holding "Accrued", assigning "Accrued" stops at this
            ' check. Assigning "Accrued " with a trailing space passes it, because ordinal
            ' equality compares every character and nothing trims the input, so the padded text is
            ' stored and reported.
            If String.Equals(_TT_ACCRUED, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ACCRUED = value
            OnPropertyChanged(NameOf(TT_ACCRUED))
        End Set
    End Property

    Public Property TT_ACCTNUMBER As String Implements IRepository.TT_ACCTNUMBER
        Get
            Return _TT_ACCTNUMBER
        End Get
        Set(value As String)
            If String.Equals(_TT_ACCTNUMBER, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            ' The value is stored verbatim: nothing trims it, limits its length or rejects
            ' Nothing, so any cleanup of the text has to happen before it is assigned.
            _TT_ACCTNUMBER = value
            OnPropertyChanged(NameOf(TT_ACCTNUMBER))
        End Set
    End Property

    Public Property TT_ACTIVATE As String Implements IRepository.TT_ACTIVATE
        Get
            Return _TT_ACTIVATE
        End Get
        Set(value As String)
            If String.Equals(_TT_ACTIVATE, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ACTIVATE = value
            ' The notification carries only the property name, not the old or new text, so a
            ' listener that needs the text reads TT_ACTIVATE back. By then the earlier value is no
            ' longer held by this property.
            OnPropertyChanged(NameOf(TT_ACTIVATE))
        End Set
    End Property

    Public Property TT_ACTIVATED As String Implements IRepository.TT_ACTIVATED
        Get
            Return _TT_ACTIVATED
        End Get
        Set(value As String)
            If String.Equals(_TT_ACTIVATED, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            ' When notification runs, the field already holds the new text. A handler that writes
            ' the same text back to TT_ACTIVATED therefore stops at the guard instead of
            ' recursing, while a handler that writes different text starts a nested notification
            ' before this one finishes.
            _TT_ACTIVATED = value
            OnPropertyChanged(NameOf(TT_ACTIVATED))
        End Set
    End Property

    Public Property TT_ACTIVETIMERSMESSAGE As String Implements IRepository.TT_ACTIVETIMERSMESSAGE
        Get
            Return _TT_ACTIVETIMERSMESSAGE
        End Get
        Set(value As String)
            If String.Equals(_TT_ACTIVETIMERSMESSAGE, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ACTIVETIMERSMESSAGE = value
            ' NameOf is resolved by the compiler into the constant "TT_ACTIVETIMERSMESSAGE", so
            ' building the reported name costs nothing at run time and cannot fail.
            OnPropertyChanged(NameOf(TT_ACTIVETIMERSMESSAGE))
        End Set
    End Property

    Public Property TT_ADD As String Implements IRepository.TT_ADD
        Get
            Return _TT_ADD
        End Get
        Set(value As String)
            ' Ordinal rather than OrdinalIgnoreCase means replacing "Add" with "ADD" counts as a
            ' change. The second characters, 'd' and 'D', have different code values, so the new
            ' text is stored and reported.
            If String.Equals(_TT_ADD, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADD = value
            OnPropertyChanged(NameOf(TT_ADD))
        End Set
    End Property

    Public Property TT_ADDAMODIFIERTO As String Implements IRepository.TT_ADDAMODIFIERTO
        Get
            Return _TT_ADDAMODIFIERTO
        End Get
        Set(value As String)
            ' Ordinal comparison also does no Unicode normalization. An accented letter written as
            ' one precomposed character and the same letter written as a base letter plus a
            ' combining mark compare unequal and raise a notification, even though both render
            ' alike.
            If String.Equals(_TT_ADDAMODIFIERTO, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADDAMODIFIERTO = value
            OnPropertyChanged(NameOf(TT_ADDAMODIFIERTO))
        End Set
    End Property

    Public Property TT_ADDANEWMENUITEMCOUNTER As String Implements IRepository.TT_ADDANEWMENUITEMCOUNTER
        Get
            Return _TT_ADDANEWMENUITEMCOUNTER
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDANEWMENUITEMCOUNTER, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADDANEWMENUITEMCOUNTER = value
            OnPropertyChanged(NameOf(TT_ADDANEWMENUITEMCOUNTER))
        End Set
    End Property

    Public Property TT_ADDANYWAY As String Implements IRepository.TT_ADDANYWAY
        Get
            Return _TT_ADDANYWAY
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDANYWAY, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            ' This assignment is the only write to _TT_ADDANYWAY in the property. If the following
            ' notification call throws, the field has already taken the new text, so the getter
            ' returns it even though the caller saw the set fail.
            _TT_ADDANYWAY = value
            OnPropertyChanged(NameOf(TT_ADDANYWAY))
        End Set
    End Property

    Public Property TT_ADDEDTOORDER As String Implements IRepository.TT_ADDEDTOORDER
        Get
            Return _TT_ADDEDTOORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDEDTOORDER, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADDEDTOORDER = value
            OnPropertyChanged(NameOf(TT_ADDEDTOORDER))
        End Set
    End Property

    Public Property TT_ADDGRATUITY As String Implements IRepository.TT_ADDGRATUITY
        Get
            Return _TT_ADDGRATUITY
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDGRATUITY, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            ' Each setter notifies as soon as it stores its text, and nothing groups the
            ' assignments. While a caller is updating many labels, a listener reacting to
            ' TT_ADDGRATUITY may find other labels still holding their earlier text.
            _TT_ADDGRATUITY = value
            OnPropertyChanged(NameOf(TT_ADDGRATUITY))
        End Set
    End Property

    Public Property TT_ADDITIONALPAYMENT As String Implements IRepository.TT_ADDITIONALPAYMENT
        Get
            Return _TT_ADDITIONALPAYMENT
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDITIONALPAYMENT, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADDITIONALPAYMENT = value
            OnPropertyChanged(NameOf(TT_ADDITIONALPAYMENT))
        End Set
    End Property

    Public Property TT_ADDNAME As String Implements IRepository.TT_ADDNAME
        Get
            Return _TT_ADDNAME
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDNAME, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            ' Nothing ties one label to another: setting TT_ADDNAME never changes or notifies any
            ' other property. Two labels with identical text still need separate assignments, and
            ' each raises its own notification.
            _TT_ADDNAME = value
            OnPropertyChanged(NameOf(TT_ADDNAME))
        End Set
    End Property

    Public Property TT_ADDNEW As String Implements IRepository.TT_ADDNEW
        Get
            Return _TT_ADDNEW
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDNEW, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADDNEW = value
            OnPropertyChanged(NameOf(TT_ADDNEW))
        End Set
    End Property

    Public Property TT_ADDNOTE As String Implements IRepository.TT_ADDNOTE
        Get
            Return _TT_ADDNOTE
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDNOTE, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADDNOTE = value
            OnPropertyChanged(NameOf(TT_ADDNOTE))
        End Set
    End Property

    Public Property TT_ADDNOTES As String Implements IRepository.TT_ADDNOTES
        Get
            Return _TT_ADDNOTES
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDNOTES, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            ' TT_ADDNOTES is independent of TT_ADDNOTE even though the names differ by one letter.
            ' Each has its own field and its own reported name, so a listener for one is not told
            ' about the other.
            _TT_ADDNOTES = value
            OnPropertyChanged(NameOf(TT_ADDNOTES))
        End Set
    End Property

    Public Property TT_ADDRESS As String Implements IRepository.TT_ADDRESS
        Get
            Return _TT_ADDRESS
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDRESS, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADDRESS = value
            OnPropertyChanged(NameOf(TT_ADDRESS))
        End Set
    End Property

    Public Property TT_ADDRESSLINE2 As String Implements IRepository.TT_ADDRESSLINE2
        Get
            Return _TT_ADDRESSLINE2
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDRESSLINE2, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            ' Assigning the same text to TT_ADDRESSLINE2 twice in a row costs one notification,
            ' not two. The first call stores and reports it, and the second finds the field equal
            ' and leaves at the guard.
            _TT_ADDRESSLINE2 = value
            OnPropertyChanged(NameOf(TT_ADDRESSLINE2))
        End Set
    End Property

    Public Property TT_ADDRESSLINE3 As String Implements IRepository.TT_ADDRESSLINE3
        Get
            Return _TT_ADDRESSLINE3
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDRESSLINE3, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADDRESSLINE3 = value
            OnPropertyChanged(NameOf(TT_ADDRESSLINE3))
        End Set
    End Property

    Public Property TT_ADDRESSNOTES As String Implements IRepository.TT_ADDRESSNOTES
        Get
            Return _TT_ADDRESSNOTES
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDRESSNOTES, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADDRESSNOTES = value
            OnPropertyChanged(NameOf(TT_ADDRESSNOTES))
        End Set
    End Property

    Public Property TT_ADDROUND As String Implements IRepository.TT_ADDROUND
        Get
            Return _TT_ADDROUND
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDROUND, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADDROUND = value
            ' The name passed here must be this property's own. When the pattern is copied for a
            ' new label, leaving another property's NameOf in place would report that other
            ' property while listeners of this one are never told.
            OnPropertyChanged(NameOf(TT_ADDROUND))
        End Set
    End Property

    Public Property TT_ADDTIP As String Implements IRepository.TT_ADDTIP
        Get
            Return _TT_ADDTIP
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDTIP, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADDTIP = value
            OnPropertyChanged(NameOf(TT_ADDTIP))
        End Set
    End Property

    Public Property TT_ADDTOORDER As String Implements IRepository.TT_ADDTOORDER
        Get
            Return _TT_ADDTOORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDTOORDER, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADDTOORDER = value
            OnPropertyChanged(NameOf(TT_ADDTOORDER))
        End Set
    End Property

    Public Property TT_ADDVALUE As String Implements IRepository.TT_ADDVALUE
        Get
            Return _TT_ADDVALUE
        End Get
        Set(value As String)
            ' The guard compares the raw field, not the getter's result, so giving the getter
            ' extra behaviour would not change which assignments count as changes.
            If String.Equals(_TT_ADDVALUE, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADDVALUE = value
            OnPropertyChanged(NameOf(TT_ADDVALUE))
        End Set
    End Property

    Public Property TT_ADDVALUETOTAL As String Implements IRepository.TT_ADDVALUETOTAL
        Get
            Return _TT_ADDVALUETOTAL
        End Get
        Set(value As String)
            If String.Equals(_TT_ADDVALUETOTAL, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADDVALUETOTAL = value
            OnPropertyChanged(NameOf(TT_ADDVALUETOTAL))
        End Set
    End Property

    Public Property TT_ADJUSTTIP As String Implements IRepository.TT_ADJUSTTIP
        Get
            Return _TT_ADJUSTTIP
        End Get
        Set(value As String)
            If String.Equals(_TT_ADJUSTTIP, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADJUSTTIP = value
            OnPropertyChanged(NameOf(TT_ADJUSTTIP))
        End Set
    End Property

    Public Property TT_ADULT As String Implements IRepository.TT_ADULT
        Get
            Return _TT_ADULT
        End Get
        Set(value As String)
            If String.Equals(_TT_ADULT, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            ' Worked example: starting from Nothing, assigning "Adult", then "Adulto", then
            ' "Adulto" again fires two notifications. The first two assignments differ from what
            ' is stored, and the third matches and stops at the guard.
            _TT_ADULT = value
            OnPropertyChanged(NameOf(TT_ADULT))
        End Set
    End Property

    Public Property TT_ADULTS As String Implements IRepository.TT_ADULTS
        Get
            Return _TT_ADULTS
        End Get
        Set(value As String)
            If String.Equals(_TT_ADULTS, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ADULTS = value
            OnPropertyChanged(NameOf(TT_ADULTS))
        End Set
    End Property

    Public Property TT_AGE As String Implements IRepository.TT_AGE
        Get
            Return _TT_AGE
        End Get
        Set(value As String)
            If String.Equals(_TT_AGE, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_AGE = value
            OnPropertyChanged(NameOf(TT_AGE))
        End Set
    End Property

    Public Property TT_AGEVERIFICATIONREQUIRED As String Implements IRepository.TT_AGEVERIFICATIONREQUIRED
        Get
            Return _TT_AGEVERIFICATIONREQUIRED
        End Get
        Set(value As String)
            If String.Equals(_TT_AGEVERIFICATIONREQUIRED, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_AGEVERIFICATIONREQUIRED = value
            OnPropertyChanged(NameOf(TT_AGEVERIFICATIONREQUIRED))
        End Set
    End Property

    ''' <summary>
    ''' NameOf yields "TT_All" with exactly this mixed casing. VB treats identifiers
    ''' case-insensitively, but a listener that compares the reported name ordinally must use the
    ''' same casing to match.
    ''' </summary>
    Public Property TT_All As String Implements IRepository.TT_All
        Get
            Return _TT_All
        End Get
        Set(value As String)
            If String.Equals(_TT_All, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_All = value
            OnPropertyChanged(NameOf(TT_All))
        End Set
    End Property

    Public Property TT_ALLITEMSSHOWN As String Implements IRepository.TT_ALLITEMSSHOWN
        Get
            Return _TT_ALLITEMSSHOWN
        End Get
        Set(value As String)
            If String.Equals(_TT_ALLITEMSSHOWN, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ALLITEMSSHOWN = value
            OnPropertyChanged(NameOf(TT_ALLITEMSSHOWN))
        End Set
    End Property

    Public Property TT_ALLOWADDITIONALITEM As String Implements IRepository.TT_ALLOWADDITIONALITEM
        Get
            Return _TT_ALLOWADDITIONALITEM
        End Get
        Set(value As String)
            If String.Equals(_TT_ALLOWADDITIONALITEM, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ALLOWADDITIONALITEM = value
            OnPropertyChanged(NameOf(TT_ALLOWADDITIONALITEM))
        End Set
    End Property

    Public Property TT_ALLOWOVERRIDE As String Implements IRepository.TT_ALLOWOVERRIDE
        Get
            Return _TT_ALLOWOVERRIDE
        End Get
        Set(value As String)
            If String.Equals(_TT_ALLOWOVERRIDE, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ALLOWOVERRIDE = value
            OnPropertyChanged(NameOf(TT_ALLOWOVERRIDE))
        End Set
    End Property

    Public Property TT_ALLPLUITEMSSHOWN As String Implements IRepository.TT_ALLPLUITEMSSHOWN
        Get
            Return _TT_ALLPLUITEMSSHOWN
        End Get
        Set(value As String)
            If String.Equals(_TT_ALLPLUITEMSSHOWN, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ALLPLUITEMSSHOWN = value
            OnPropertyChanged(NameOf(TT_ALLPLUITEMSSHOWN))
        End Set
    End Property

    Public Property TT_ALLSKUITEMSSHOWN As String Implements IRepository.TT_ALLSKUITEMSSHOWN
        Get
            Return _TT_ALLSKUITEMSSHOWN
        End Get
        Set(value As String)
            If String.Equals(_TT_ALLSKUITEMSSHOWN, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ALLSKUITEMSSHOWN = value
            OnPropertyChanged(NameOf(TT_ALLSKUITEMSSHOWN))
        End Set
    End Property

    Public Property TT_ALLSTATIONS As String Implements IRepository.TT_ALLSTATIONS
        Get
            Return _TT_ALLSTATIONS
        End Get
        Set(value As String)
            If String.Equals(_TT_ALLSTATIONS, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ALLSTATIONS = value
            OnPropertyChanged(NameOf(TT_ALLSTATIONS))
        End Set
    End Property

    Public Property TT_ALLSTATIONSALLDRAWERS As String Implements IRepository.TT_ALLSTATIONSALLDRAWERS
        Get
            Return _TT_ALLSTATIONSALLDRAWERS
        End Get
        Set(value As String)
            If String.Equals(_TT_ALLSTATIONSALLDRAWERS, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ALLSTATIONSALLDRAWERS = value
            OnPropertyChanged(NameOf(TT_ALLSTATIONSALLDRAWERS))
        End Set
    End Property

    Public Property TT_AllTypes As String Implements IRepository.TT_AllTypes
        Get
            Return _TT_AllTypes
        End Get
        Set(value As String)
            ' String.Equals here is the shared overload, so it does not throw when the stored
            ' field is Nothing. An instance call such as _TT_AllTypes.Equals(value) would throw on
            ' a Nothing field.
            If String.Equals(_TT_AllTypes, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_AllTypes = value
            OnPropertyChanged(NameOf(TT_AllTypes))
        End Set
    End Property

    Public Property TT_ALLUSERS As String Implements IRepository.TT_ALLUSERS
        Get
            Return _TT_ALLUSERS
        End Get
        Set(value As String)
            If String.Equals(_TT_ALLUSERS, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ALLUSERS = value
            OnPropertyChanged(NameOf(TT_ALLUSERS))
        End Set
    End Property

    Public Property TT_ALTERNATEPHONE As String Implements IRepository.TT_ALTERNATEPHONE
        Get
            Return _TT_ALTERNATEPHONE
        End Get
        Set(value As String)
            If String.Equals(_TT_ALTERNATEPHONE, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ALTERNATEPHONE = value
            OnPropertyChanged(NameOf(TT_ALTERNATEPHONE))
        End Set
    End Property

    Public Property TT_AM As String Implements IRepository.TT_AM
        Get
            Return _TT_AM
        End Get
        Set(value As String)
            If String.Equals(_TT_AM, value, StringComparison.Ordinal) Then
                ' The reverse of the empty-string case holds too: clearing the label from "" to
                ' Nothing passes this check, stores Nothing and reports a change, so listeners
                ' must accept Nothing as a possible value.
                Exit Property
            End If
            _TT_AM = value
            OnPropertyChanged(NameOf(TT_AM))
        End Set
    End Property

    Public Property TT_AMOUNT As String Implements IRepository.TT_AMOUNT
        Get
            Return _TT_AMOUNT
        End Get
        Set(value As String)
            If String.Equals(_TT_AMOUNT, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_AMOUNT = value
            OnPropertyChanged(NameOf(TT_AMOUNT))
        End Set
    End Property

    Public Property TT_AMOUNTTENDERED As String Implements IRepository.TT_AMOUNTTENDERED
        Get
            Return _TT_AMOUNTTENDERED
        End Get
        Set(value As String)
            ' The comparison is purely textual even when a label holds digits or symbols. "10" and
            ' "10.0" differ, so the setter reports a change whatever the strings mean.
            If String.Equals(_TT_AMOUNTTENDERED, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_AMOUNTTENDERED = value
            OnPropertyChanged(NameOf(TT_AMOUNTTENDERED))
        End Set
    End Property

    Public Property TT_AMOUNTTENDEREDFOREIGN As String Implements IRepository.TT_AMOUNTTENDEREDFOREIGN
        Get
            Return _TT_AMOUNTTENDEREDFOREIGN
        End Get
        Set(value As String)
            If String.Equals(_TT_AMOUNTTENDEREDFOREIGN, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_AMOUNTTENDEREDFOREIGN = value
            OnPropertyChanged(NameOf(TT_AMOUNTTENDEREDFOREIGN))
        End Set
    End Property

    Public Property TT_AMOUNTTENDEREDLOCAL As String Implements IRepository.TT_AMOUNTTENDEREDLOCAL
        Get
            Return _TT_AMOUNTTENDEREDLOCAL
        End Get
        Set(value As String)
            If String.Equals(_TT_AMOUNTTENDEREDLOCAL, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_AMOUNTTENDEREDLOCAL = value
            OnPropertyChanged(NameOf(TT_AMOUNTTENDEREDLOCAL))
        End Set
    End Property

    Public Property TT_AMOUNTTOMYHOUSEACCOUNT As String Implements IRepository.TT_AMOUNTTOMYHOUSEACCOUNT
        Get
            Return _TT_AMOUNTTOMYHOUSEACCOUNT
        End Get
        Set(value As String)
            If String.Equals(_TT_AMOUNTTOMYHOUSEACCOUNT, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_AMOUNTTOMYHOUSEACCOUNT = value
            ' The field written above and the name reported here must belong to the same label.
            ' The compiler checks that TT_AMOUNTTOMYHOUSEACCOUNT exists, but not that this setter
            ' writes the field that goes with it.
            OnPropertyChanged(NameOf(TT_AMOUNTTOMYHOUSEACCOUNT))
        End Set
    End Property

    Public Property TT_ANYTABLE As String Implements IRepository.TT_ANYTABLE
        Get
            Return _TT_ANYTABLE
        End Get
        Set(value As String)
            If String.Equals(_TT_ANYTABLE, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ANYTABLE = value
            OnPropertyChanged(NameOf(TT_ANYTABLE))
        End Set
    End Property

    Public Property TT_APPLICATIONTHEME As String Implements IRepository.TT_APPLICATIONTHEME
        Get
            Return _TT_APPLICATIONTHEME
        End Get
        Set(value As String)
            If String.Equals(_TT_APPLICATIONTHEME, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_APPLICATIONTHEME = value
            OnPropertyChanged(NameOf(TT_APPLICATIONTHEME))
        End Set
    End Property

    Public Property TT_ARCHIVED As String Implements IRepository.TT_ARCHIVED
        Get
            Return _TT_ARCHIVED
        End Get
        Set(value As String)
            ' The setter tells its caller nothing about whether a change happened. Code that needs
            ' to know must compare before assigning or listen for the notification.
            If String.Equals(_TT_ARCHIVED, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ARCHIVED = value
            OnPropertyChanged(NameOf(TT_ARCHIVED))
        End Set
    End Property

    Public Property TT_ARRIVALTIME As String Implements IRepository.TT_ARRIVALTIME
        Get
            Return _TT_ARRIVALTIME
        End Get
        Set(value As String)
            If String.Equals(_TT_ARRIVALTIME, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ARRIVALTIME = value
            OnPropertyChanged(NameOf(TT_ARRIVALTIME))
        End Set
    End Property

    ''' <summary>
    ''' VB allows a property name to differ from the interface member it implements; here both use
    ''' the same long name. Because NameOf reports the class property's name, keeping them identical
    ''' means listeners see the same string whether they know the label through the class or through
    ''' IRepository.
    ''' </summary>
    Public Property TT_ASKTHECUSTOMERTODOWNLOADTHEAPPANDSIGNUPORCLICKSIGNUPBELOW As String Implements IRepository.TT_ASKTHECUSTOMERTODOWNLOADTHEAPPANDSIGNUPORCLICKSIGNUPBELOW
        Get
            Return _TT_ASKTHECUSTOMERTODOWNLOADTHEAPPANDSIGNUPORCLICKSIGNUPBELOW
        End Get
        Set(value As String)
            If String.Equals(_TT_ASKTHECUSTOMERTODOWNLOADTHEAPPANDSIGNUPORCLICKSIGNUPBELOW, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ASKTHECUSTOMERTODOWNLOADTHEAPPANDSIGNUPORCLICKSIGNUPBELOW = value
            OnPropertyChanged(NameOf(TT_ASKTHECUSTOMERTODOWNLOADTHEAPPANDSIGNUPORCLICKSIGNUPBELOW))
        End Set
    End Property

    Public Property TT_ASSIGNTONEXTGUEST As String Implements IRepository.TT_ASSIGNTONEXTGUEST
        Get
            Return _TT_ASSIGNTONEXTGUEST
        End Get
        Set(value As String)
            If String.Equals(_TT_ASSIGNTONEXTGUEST, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ASSIGNTONEXTGUEST = value
            OnPropertyChanged(NameOf(TT_ASSIGNTONEXTGUEST))
        End Set
    End Property

    Public Property TT_AT As String Implements IRepository.TT_AT
        Get
            Return _TT_AT
        End Get
        Set(value As String)
            ' Short texts follow the same rule as long ones: a one- or two-character label is
            ' still compared character by character, so "at" and "At" are different values.
            If String.Equals(_TT_AT, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_AT = value
            OnPropertyChanged(NameOf(TT_AT))
        End Set
    End Property

    Public Property TT_ATLEASTONEADDRESSISREQUIRED As String Implements IRepository.TT_ATLEASTONEADDRESSISREQUIRED
        Get
            Return _TT_ATLEASTONEADDRESSISREQUIRED
        End Get
        Set(value As String)
            If String.Equals(_TT_ATLEASTONEADDRESSISREQUIRED, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_ATLEASTONEADDRESSISREQUIRED = value
            OnPropertyChanged(NameOf(TT_ATLEASTONEADDRESSISREQUIRED))
        End Set
    End Property

    Public Property TT_AUTHCODE As String Implements IRepository.TT_AUTHCODE
        Get
            Return _TT_AUTHCODE
        End Get
        Set(value As String)
            If String.Equals(_TT_AUTHCODE, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_AUTHCODE = value
            OnPropertyChanged(NameOf(TT_AUTHCODE))
        End Set
    End Property

    Public Property TT_AUTHORIZEDAMOUNT As String Implements IRepository.TT_AUTHORIZEDAMOUNT
        Get
            Return _TT_AUTHORIZEDAMOUNT
        End Get
        Set(value As String)
            ' For an unchanged value, the whole setter amounts to one ordinal comparison and a
            ' return. A changed value adds the store and the notification, so repeated identical
            ' assignments stay cheap.
            If String.Equals(_TT_AUTHORIZEDAMOUNT, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            _TT_AUTHORIZEDAMOUNT = value
            OnPropertyChanged(NameOf(TT_AUTHORIZEDAMOUNT))
        End Set
    End Property

    Public Property TT_AUTOMATIC As String Implements IRepository.TT_AUTOMATIC
        Get
            Return _TT_AUTOMATIC
        End Get
        Set(value As String)
            If String.Equals(_TT_AUTOMATIC, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            ' Storing Nothing here is allowed and makes the getter return Nothing until a later
            ' set supplies text.
            _TT_AUTOMATIC = value
            OnPropertyChanged(NameOf(TT_AUTOMATIC))
        End Set
    End Property

    Public Property TT_AUTOMATICGRATUITY As String Implements IRepository.TT_AUTOMATICGRATUITY
        Get
            Return _TT_AUTOMATICGRATUITY
        End Get
        Set(value As String)
            If String.Equals(_TT_AUTOMATICGRATUITY, value, StringComparison.Ordinal) Then
                Exit Property
            End If
            ' Like every property here, this one keeps the order compare, store, notify. A label
            ' added after it should copy all three steps, since dropping the guard would notify on
            ' every assignment and dropping the notification would leave bound displays showing
            ' old text.
            _TT_AUTOMATICGRATUITY = value
            OnPropertyChanged(NameOf(TT_AUTOMATICGRATUITY))
        End Set
    End Property


#End Region


End Class
