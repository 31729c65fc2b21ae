' Holds a block of string captions on the shared Repository object, each a read-write property
' that implements the matching IRepository member over its own private field. A read hands back
' the stored text unchanged. A write compares the new text ordinally with the stored one and
' returns at once when they match; otherwise it stores the text and calls NotifyPropertyChanged
' with the DalneTra.PropertyNames constant for that same property, so bound views reload only that
' caption. No property reads or writes another's field, so the captions share no state besides the
' object itself and need no particular order of assignment.
Imports PosExtensions.FromApi
Imports CloudClientSvc
Imports CloudContract
Imports HttpClientAPI
Imports MobileEntities
Imports CommonUtilitiesNF
Imports PosExtensions.FromApp
Imports Newtonsoft.Json
Imports LormeTia
Imports CommunityToolkit.Mvvm.Messaging
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Partial Public Class Repository
    Implements INotifyPropertyChanged, IRepository

    ''' <summary>
    ''' Every caption property in this file follows the same three steps: compare with the stored
    ''' text, store it, then notify under this property's own name. Keep all three, in this order,
    ''' when adding a caption. Without the compare, a binding gets redundant refreshes. Without the
    ''' notify, it never sees the new text.
    ''' </summary>
    Public Property TT_CAPTURE As String Implements IRepository.TT_CAPTURE
        Get
            ' Strings are immutable, so returning the stored reference lets no caller edit the
            ' caption in place. The only way to change what bindings show is to go through the
            ' setter.
            Return _TT_CAPTURE
        End Get
        Set(value As String)
            ' Ordinal comparison matches text exactly, ignores the current culture and treats case
            ' as significant. "Card" replacing "CARD" therefore counts as a change and raises an
            ' event, while assigning the same text again returns early with no event. Nothing and
            ' "" are not equal here, so replacing Nothing with "" still refreshes the screen. Two
            ' Nothing values are equal, so setting Nothing over Nothing raises nothing.
            If String.Equals(_TT_CAPTURE, value, StringComparison.Ordinal) Then
                ' Returning before the store leaves the field untouched and raises nothing.
                ' Assigning one text three times in a row raises exactly one change event, on the
                ' first assignment.
                Return
            End If
            ' The field is written before the notification so that a handler reading TT_CAPTURE
            ' during the event sees the new text. If these two lines were swapped, listeners would
            ' read the old caption and the screen would stay one value behind.
            _TT_CAPTURE = value
            ' The name comes from a shared constant rather than a literal. It must name this same
            ' property. If it named another one, that other binding would refresh and this caption
            ' would stay stale on screen. The same rule applies to every setter below.
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CAPTURE)
        End Set
    End Property

    Public Property TT_CARD As String Implements IRepository.TT_CARD
        Get
            ' A read raises no notification, so a binding can call this getter any number of times
            ' without causing another refresh.
            Return _TT_CARD
        End Get
        Set(value As String)
            ' The check is made against the backing field, not the getter. Any code that writes
            ' _TT_CARD directly skips both this check and the notification below, so bound screens
            ' would not update.
            If String.Equals(_TT_CARD, value, StringComparison.Ordinal) Then
                ' A bulk reload that reassigns every caption stops here for each unchanged text,
                ' so only the captions whose wording actually differs make their bindings redraw.
                Return
            End If
            ' The value is stored exactly as given, with no trimming. Assigning "Card " after
            ' "Card" counts as a change, raises an event, and the trailing space reaches the
            ' screen.
            _TT_CARD = value
            ' The notification is the setter's last statement, so nothing in this setter runs
            ' after listeners have been told, and no step here depends on what a handler does.
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CARD)
        End Set
    End Property

    ''' <summary>
    ''' Because this property implements the IRepository member, code that holds only the interface
    ''' reaches this same setter and gets the same comparison and notification.
    ''' </summary>
    Public Property TT_CARDDEACTIVATED As String Implements IRepository.TT_CARDDEACTIVATED
        Get
            Return _TT_CARDDEACTIVATED
        End Get
        Set(value As String)
            ' Ordinal comparison looks at UTF-16 code units, not at how the text renders. An "é"
            ' written as one precomposed character and an "é" written as "e" plus a combining
            ' accent look the same on screen but differ here, so swapping one form for the other
            ' raises an event.
            If String.Equals(_TT_CARDDEACTIVATED, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CARDDEACTIVATED = value
            ' If the notification call throws, the field already holds the new text, so later
            ' reads return it even though listeners may not have been told.
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CARDDEACTIVATED)
        End Set
    End Property

    Public Property TT_CARDEXPIRED As String Implements IRepository.TT_CARDEXPIRED
        Get
            Return _TT_CARDEXPIRED
        End Get
        Set(value As String)
            ' Two empty strings are equal under ordinal comparison, so assigning "" to a caption
            ' that already holds "" returns here with no event.
            If String.Equals(_TT_CARDEXPIRED, value, StringComparison.Ordinal) Then
                Return
            End If
            ' Assigning Nothing over stored text such as "Expired" passes the check, because
            ' Nothing never equals a non-null string. The field becomes Nothing, and the getter
            ' then returns Nothing with no substitute text.
            _TT_CARDEXPIRED = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CARDEXPIRED)
        End Set
    End Property

    Public Property TT_CARDHOLDER As String Implements IRepository.TT_CARDHOLDER
        Get
            Return _TT_CARDHOLDER
        End Get
        Set(value As String)
            ' A change handler that reads this caption and writes the same text back stops at this
            ' check, so that write-back cannot start a chain of notifications.
            If String.Equals(_TT_CARDHOLDER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CARDHOLDER = value
            ' If a handler runs during this call and assigns a different text, the setter runs
            ' again inside this one, stores that text and raises its own notification. Nothing
            ' follows this line, so the outer call adds no further step afterwards.
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CARDHOLDER)
        End Set
    End Property

    Public Property TT_CARDID As String Implements IRepository.TT_CARDID
        Get
            Return _TT_CARDID
        End Get
        Set(value As String)
            ' Line endings count as text. "Card" & vbCrLf & "ID" and "Card" & vbLf & "ID" differ
            ' ordinally, so switching between them raises an event even though both show two
            ' lines.
            If String.Equals(_TT_CARDID, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CARDID = value
            ' One real change raises exactly one notification, however much of the text changed. A
            ' one-letter edit and a full rewrite look the same to listeners.
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CARDID)
        End Set
    End Property

    Public Property TT_CARDISSUER As String Implements IRepository.TT_CARDISSUER
        Get
            ' No fallback text is supplied when the field is empty or Nothing. The binding
            ' receives whatever was last stored.
            Return _TT_CARDISSUER
        End Get
        Set(value As String)
            ' The comparison is made only against the text stored last, with no history. Assigning
            ' "A", then "B", then "A" again raises three events, one per assignment.
            If String.Equals(_TT_CARDISSUER, value, StringComparison.Ordinal) Then
                Return
            End If
            ' The setter reports nothing back, so a caller cannot tell from the assignment whether
            ' an event was raised. If it needs to know, it must compare with the getter first.
            _TT_CARDISSUER = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CARDISSUER)
        End Set
    End Property

    Public Property TT_CARDNOTFOUND As String Implements IRepository.TT_CARDNOTFOUND
        Get
            Return _TT_CARDNOTFOUND
        End Get
        Set(value As String)
            ' Each caption compares only with its own field. Giving TT_CARDNOTFOUND and
            ' TT_CARDOUTOFFUNDS the same text raises one event for each, because neither check
            ' looks at the other.
            If String.Equals(_TT_CARDNOTFOUND, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CARDNOTFOUND = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CARDNOTFOUND)
        End Set
    End Property

    Public Property TT_CARDOUTOFFUNDS As String Implements IRepository.TT_CARDOUTOFFUNDS
        Get
            Return _TT_CARDOUTOFFUNDS
        End Get
        Set(value As String)
            ' Ordinal comparison uses no culture data. Whether an assignment raises an event
            ' depends only on the two strings and is the same on every device, whatever its
            ' regional settings.
            If String.Equals(_TT_CARDOUTOFFUNDS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CARDOUTOFFUNDS = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CARDOUTOFFUNDS)
        End Set
    End Property

    Public Property TT_CARDSTATUS As String Implements IRepository.TT_CARDSTATUS
        Get
            Return _TT_CARDSTATUS
        End Get
        Set(value As String)
            ' The comparison is by content, not by reference. A new string built by concatenation
            ' that spells the stored text exactly is equal here and raises nothing.
            If String.Equals(_TT_CARDSTATUS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CARDSTATUS = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CARDSTATUS)
        End Set
    End Property

    Public Property TT_CARDSWIPE As String Implements IRepository.TT_CARDSWIPE
        Get
            Return _TT_CARDSWIPE
        End Get
        Set(value As String)
            ' A regular space and a non-breaking space (U+00A0) are different code units. "Card
            ' swipe" written with either one counts as a change even though the two look alike.
            If String.Equals(_TT_CARDSWIPE, value, StringComparison.Ordinal) Then
                Return
            End If
            ' The field is written whether or not anything is listening yet, so a reader that
            ' arrives later still gets the latest text through the getter.
            _TT_CARDSWIPE = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CARDSWIPE)
        End Set
    End Property

    Public Property TT_CARDTRACK As String Implements IRepository.TT_CARDTRACK
        Get
            Return _TT_CARDTRACK
        End Get
        Set(value As String)
            ' Whitespace-only text is not empty here. " " and "" differ, so clearing a caption
            ' from a single space to "" raises an event.
            If String.Equals(_TT_CARDTRACK, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CARDTRACK = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CARDTRACK)
        End Set
    End Property

    Public Property TT_CARDTYPE As String Implements IRepository.TT_CARDTYPE
        Get
            Return _TT_CARDTYPE
        End Get
        Set(value As String)
            ' No case or letter mapping is applied. "ß" and "SS" are different strings here, so
            ' replacing one with the other raises an event.
            If String.Equals(_TT_CARDTYPE, value, StringComparison.Ordinal) Then
                Return
            End If
            ' The same string instance may be stored in several captions. Because strings are
            ' immutable, assigning a new text to one caption later leaves the others as they were.
            _TT_CARDTYPE = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CARDTYPE)
        End Set
    End Property

    Public Property TT_CASH As String Implements IRepository.TT_CASH
        Get
            Return _TT_CASH
        End Get
        Set(value As String)
            ' A tab and a space are different characters, so "Cash" & vbTab & "total" and "Cash
            ' total" count as different texts.
            If String.Equals(_TT_CASH, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASH = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASH)
        End Set
    End Property

    Public Property TT_CASHBACK As String Implements IRepository.TT_CASHBACK
        Get
            Return _TT_CASHBACK
        End Get
        Set(value As String)
            If String.Equals(_TT_CASHBACK, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASHBACK = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASHBACK)
        End Set
    End Property

    Public Property TT_CASHBANK As String Implements IRepository.TT_CASHBANK
        Get
            Return _TT_CASHBANK
        End Get
        Set(value As String)
            ' The shared String.Equals accepts Nothing on either side without throwing, which an
            ' instance call such as value.Equals would not. A first assignment or a Nothing value
            ' therefore needs no separate null check before this line.
            If String.Equals(_TT_CASHBANK, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASHBANK = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASHBANK)
        End Set
    End Property

    Public Property TT_CASHDISCOUNT As String Implements IRepository.TT_CASHDISCOUNT
        Get
            Return _TT_CASHDISCOUNT
        End Get
        Set(value As String)
            ' Text with numbers or symbols is still compared as plain characters. "5%" and "5 %"
            ' count as different captions, and either one is stored exactly as written.
            If String.Equals(_TT_CASHDISCOUNT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASHDISCOUNT = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASHDISCOUNT)
        End Set
    End Property

    Public Property TT_CASHDRAWER As String Implements IRepository.TT_CASHDRAWER
        Get
            ' The getter applies no formatting of its own. Any formatting a view needs happens
            ' after the stored text is returned.
            Return _TT_CASHDRAWER
        End Get
        Set(value As String)
            If String.Equals(_TT_CASHDRAWER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASHDRAWER = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASHDRAWER)
        End Set
    End Property

    Public Property TT_CASHDRAWERCOUNT As String Implements IRepository.TT_CASHDRAWERCOUNT
        Get
            Return _TT_CASHDRAWERCOUNT
        End Get
        Set(value As String)
            ' Numeric-looking text is compared character by character, not as a number. "10" and
            ' "10.0" differ, so replacing one with the other raises an event even if both mean the
            ' same amount.
            If String.Equals(_TT_CASHDRAWERCOUNT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASHDRAWERCOUNT = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASHDRAWERCOUNT)
        End Set
    End Property

    ''' <summary>
    ''' This name keeps its mixed case. The binding name, the backing field and the PropertyNames
    ''' entry all spell it this way, so renaming any one of them means renaming all three together.
    ''' </summary>
    Public Property TT_CashDrawerId As String Implements IRepository.TT_CashDrawerId
        Get
            Return _TT_CashDrawerId
        End Get
        Set(value As String)
            If String.Equals(_TT_CashDrawerId, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CashDrawerId = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CashDrawerId)
        End Set
    End Property

    Public Property TT_CASHDRAWEROPEN As String Implements IRepository.TT_CASHDRAWEROPEN
        Get
            Return _TT_CASHDRAWEROPEN
        End Get
        Set(value As String)
            If String.Equals(_TT_CASHDRAWEROPEN, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASHDRAWEROPEN = value
            ' The name passed here must be a real property name. By the usual
            ' INotifyPropertyChanged convention, an empty or Nothing name tells listeners that
            ' every property changed, which would make each bound caption reload at once.
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASHDRAWEROPEN)
        End Set
    End Property

    ''' <summary>
    ''' TT_CASHDRAWER and TT_CASHDRAWERS are distinct properties. A binding on one is never
    ''' refreshed by assigning the other.
    ''' </summary>
    Public Property TT_CASHDRAWERS As String Implements IRepository.TT_CASHDRAWERS
        Get
            Return _TT_CASHDRAWERS
        End Get
        Set(value As String)
            If String.Equals(_TT_CASHDRAWERS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASHDRAWERS = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASHDRAWERS)
        End Set
    End Property

    ''' <summary>
    ''' The property is public and writable, so any code holding a Repository reference can change
    ''' this caption. Bound views update the same way no matter which code made the write.
    ''' </summary>
    Public Property TT_CASHDRAWERSETTINGS As String Implements IRepository.TT_CASHDRAWERSETTINGS
        Get
            Return _TT_CASHDRAWERSETTINGS
        End Get
        Set(value As String)
            If String.Equals(_TT_CASHDRAWERSETTINGS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASHDRAWERSETTINGS = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASHDRAWERSETTINGS)
        End Set
    End Property

    Public Property TT_CASHDROPDELETECONFIRMATION As String Implements IRepository.TT_CASHDROPDELETECONFIRMATION
        Get
            Return _TT_CASHDROPDELETECONFIRMATION
        End Get
        Set(value As String)
            ' The whole string is compared, so a long text that differs from the stored one only
            ' in its last character is still treated as new and raises an event.
            If String.Equals(_TT_CASHDROPDELETECONFIRMATION, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASHDROPDELETECONFIRMATION = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASHDROPDELETECONFIRMATION)
        End Set
    End Property

    ''' <summary>
    ''' This name is mixed case like TT_CashDrawerId. The property, the field and the PropertyNames
    ''' entry must keep the same spelling.
    ''' </summary>
    Public Property TT_CashDropId As String Implements IRepository.TT_CashDropId
        Get
            Return _TT_CashDropId
        End Get
        Set(value As String)
            If String.Equals(_TT_CashDropId, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CashDropId = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CashDropId)
        End Set
    End Property

    ''' <summary>
    ''' TT_CASHDROPS and TT_CashDropId notify under different names. Setting either one leaves the
    ''' other's bindings untouched.
    ''' </summary>
    Public Property TT_CASHDROPS As String Implements IRepository.TT_CASHDROPS
        Get
            Return _TT_CASHDROPS
        End Get
        Set(value As String)
            If String.Equals(_TT_CASHDROPS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASHDROPS = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASHDROPS)
        End Set
    End Property

    Public Property TT_CASHGRATUITIESDECLARATION As String Implements IRepository.TT_CASHGRATUITIESDECLARATION
        Get
            Return _TT_CASHGRATUITIESDECLARATION
        End Get
        Set(value As String)
            If String.Equals(_TT_CASHGRATUITIESDECLARATION, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASHGRATUITIESDECLARATION = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASHGRATUITIESDECLARATION)
        End Set
    End Property

    Public Property TT_CASHIER As String Implements IRepository.TT_CASHIER
        Get
            Return _TT_CASHIER
        End Get
        Set(value As String)
            ' Writing a caption's own value back, as in TT_CASHIER = TT_CASHIER, always stops
            ' here. Reassigning therefore cannot force a redraw of unchanged text; a refresh needs
            ' either different text or a notification raised some other way.
            If String.Equals(_TT_CASHIER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASHIER = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASHIER)
        End Set
    End Property

    Public Property TT_CASHINDRAWER As String Implements IRepository.TT_CASHINDRAWER
        Get
            Return _TT_CASHINDRAWER
        End Get
        Set(value As String)
            If String.Equals(_TT_CASHINDRAWER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASHINDRAWER = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASHINDRAWER)
        End Set
    End Property

    Public Property TT_CASHPAIDOUT As String Implements IRepository.TT_CASHPAIDOUT
        Get
            Return _TT_CASHPAIDOUT
        End Get
        Set(value As String)
            If String.Equals(_TT_CASHPAIDOUT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASHPAIDOUT = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASHPAIDOUT)
        End Set
    End Property

    Public Property TT_CASHPAYOUT As String Implements IRepository.TT_CASHPAYOUT
        Get
            Return _TT_CASHPAYOUT
        End Get
        Set(value As String)
            If String.Equals(_TT_CASHPAYOUT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CASHPAYOUT = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CASHPAYOUT)
        End Set
    End Property

    Public Property TT_CHANGE As String Implements IRepository.TT_CHANGE
        Get
            Return _TT_CHANGE
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHANGE = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGE)
        End Set
    End Property

    ''' <summary>
    ''' Each caption in the CHANGE group has its own field and notification, and none of them is
    ''' derived from another. Assigning TT_CHANGE does not touch TT_CHANGECUSTOMER or any other
    ''' caption in the group.
    ''' </summary>
    Public Property TT_CHANGECUSTOMER As String Implements IRepository.TT_CHANGECUSTOMER
        Get
            Return _TT_CHANGECUSTOMER
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGECUSTOMER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHANGECUSTOMER = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGECUSTOMER)
        End Set
    End Property

    Public Property TT_CHANGEDRIVER As String Implements IRepository.TT_CHANGEDRIVER
        Get
            Return _TT_CHANGEDRIVER
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGEDRIVER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHANGEDRIVER = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGEDRIVER)
        End Set
    End Property

    Public Property TT_CHANGEDUE As String Implements IRepository.TT_CHANGEDUE
        Get
            Return _TT_CHANGEDUE
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGEDUE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHANGEDUE = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGEDUE)
        End Set
    End Property

    ''' <summary>
    ''' TT_CHANGEDUE, TT_CHANGEDUEFOREIGN and TT_CHANGEDUEINCLUDES are independent captions. Setting
    ''' one raises only its own name, so a screen that shows all three refreshes all three only when
    ''' each is assigned.
    ''' </summary>
    Public Property TT_CHANGEDUEFOREIGN As String Implements IRepository.TT_CHANGEDUEFOREIGN
        Get
            Return _TT_CHANGEDUEFOREIGN
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGEDUEFOREIGN, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHANGEDUEFOREIGN = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGEDUEFOREIGN)
        End Set
    End Property

    Public Property TT_CHANGEDUEINCLUDES As String Implements IRepository.TT_CHANGEDUEINCLUDES
        Get
            Return _TT_CHANGEDUEINCLUDES
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGEDUEINCLUDES, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHANGEDUEINCLUDES = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGEDUEINCLUDES)
        End Set
    End Property

    Public Property TT_CHANGEITEMNAME As String Implements IRepository.TT_CHANGEITEMNAME
        Get
            Return _TT_CHANGEITEMNAME
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGEITEMNAME, value, StringComparison.Ordinal) Then
                Return
            End If
            ' The field keeps only the latest text. The earlier value is discarded here, and this
            ' property offers no way to get it back.
            _TT_CHANGEITEMNAME = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGEITEMNAME)
        End Set
    End Property

    Public Property TT_CHANGELOYALTYCARD As String Implements IRepository.TT_CHANGELOYALTYCARD
        Get
            Return _TT_CHANGELOYALTYCARD
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGELOYALTYCARD, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHANGELOYALTYCARD = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGELOYALTYCARD)
        End Set
    End Property

    Public Property TT_CHANGENAME As String Implements IRepository.TT_CHANGENAME
        Get
            Return _TT_CHANGENAME
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGENAME, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHANGENAME = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGENAME)
        End Set
    End Property

    Public Property TT_CHANGEPAYMENTMETHOD As String Implements IRepository.TT_CHANGEPAYMENTMETHOD
        Get
            Return _TT_CHANGEPAYMENTMETHOD
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGEPAYMENTMETHOD, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHANGEPAYMENTMETHOD = value
            ' The call passes only the property name, not the old or new text. A listener that
            ' needs the text reads it back through the getter, which already returns the new value
            ' at this point.
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGEPAYMENTMETHOD)
        End Set
    End Property

    Public Property TT_CHANGEQUANTITYORGUEST As String Implements IRepository.TT_CHANGEQUANTITYORGUEST
        Get
            Return _TT_CHANGEQUANTITYORGUEST
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGEQUANTITYORGUEST, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHANGEQUANTITYORGUEST = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGEQUANTITYORGUEST)
        End Set
    End Property

    Public Property TT_CHANGEREWARDSCARD As String Implements IRepository.TT_CHANGEREWARDSCARD
        Get
            Return _TT_CHANGEREWARDSCARD
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGEREWARDSCARD, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHANGEREWARDSCARD = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGEREWARDSCARD)
        End Set
    End Property

    Public Property TT_CHANGESTARTTIME As String Implements IRepository.TT_CHANGESTARTTIME
        Get
            Return _TT_CHANGESTARTTIME
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGESTARTTIME, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHANGESTARTTIME = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGESTARTTIME)
        End Set
    End Property

    Public Property TT_CHANGETABLE As String Implements IRepository.TT_CHANGETABLE
        Get
            Return _TT_CHANGETABLE
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGETABLE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHANGETABLE = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGETABLE)
        End Set
    End Property

    Public Property TT_CHANGETHECUSTOMERNAME As String Implements IRepository.TT_CHANGETHECUSTOMERNAME
        Get
            Return _TT_CHANGETHECUSTOMERNAME
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGETHECUSTOMERNAME, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHANGETHECUSTOMERNAME = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGETHECUSTOMERNAME)
        End Set
    End Property

    Public Property TT_CHANGEWEIGHT As String Implements IRepository.TT_CHANGEWEIGHT
        Get
            Return _TT_CHANGEWEIGHT
        End Get
        Set(value As String)
            If String.Equals(_TT_CHANGEWEIGHT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHANGEWEIGHT = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHANGEWEIGHT)
        End Set
    End Property

    Public Property TT_CHARGE As String Implements IRepository.TT_CHARGE
        Get
            Return _TT_CHARGE
        End Get
        Set(value As String)
            ' A trailing line break is part of the text. "Charge" and "Charge" & vbCrLf are
            ' unequal, so adding or removing one raises an event.
            If String.Equals(_TT_CHARGE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHARGE = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHARGE)
        End Set
    End Property

    ''' <summary>
    ''' TT_CHARGE and TT_CHARGEAMOUNT are stored separately, so both must be assigned for both
    ''' captions to show new text.
    ''' </summary>
    Public Property TT_CHARGEAMOUNT As String Implements IRepository.TT_CHARGEAMOUNT
        Get
            Return _TT_CHARGEAMOUNT
        End Get
        Set(value As String)
            If String.Equals(_TT_CHARGEAMOUNT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHARGEAMOUNT = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHARGEAMOUNT)
        End Set
    End Property

    ''' <summary>
    ''' TT_CheckedIn and TT_CHECKIN differ in more than case, and each has its own field and its own
    ''' notification. Setting one never refreshes a binding on the other.
    ''' </summary>
    Public Property TT_CheckedIn As String Implements IRepository.TT_CheckedIn
        Get
            Return _TT_CheckedIn
        End Get
        Set(value As String)
            If String.Equals(_TT_CheckedIn, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CheckedIn = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CheckedIn)
        End Set
    End Property

    Public Property TT_CHECKID As String Implements IRepository.TT_CHECKID
        Get
            Return _TT_CHECKID
        End Get
        Set(value As String)
            If String.Equals(_TT_CHECKID, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHECKID = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHECKID)
        End Set
    End Property

    Public Property TT_CHECKIN As String Implements IRepository.TT_CHECKIN
        Get
            Return _TT_CHECKIN
        End Get
        Set(value As String)
            If String.Equals(_TT_CHECKIN, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHECKIN = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHECKIN)
        End Set
    End Property

    ''' <summary>
    ''' TT_CHECKIN, TT_CHECKINALL and TT_CHECKINDELIVERY raise only their own names. Updating the
    ''' base caption does not refresh the other two.
    ''' </summary>
    Public Property TT_CHECKINALL As String Implements IRepository.TT_CHECKINALL
        Get
            Return _TT_CHECKINALL
        End Get
        Set(value As String)
            If String.Equals(_TT_CHECKINALL, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHECKINALL = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHECKINALL)
        End Set
    End Property

    Public Property TT_CHECKINDELIVERY As String Implements IRepository.TT_CHECKINDELIVERY
        Get
            Return _TT_CHECKINDELIVERY
        End Get
        Set(value As String)
            If String.Equals(_TT_CHECKINDELIVERY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHECKINDELIVERY = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHECKINDELIVERY)
        End Set
    End Property

    Public Property TT_CHECKS As String Implements IRepository.TT_CHECKS
        Get
            Return _TT_CHECKS
        End Get
        Set(value As String)
            If String.Equals(_TT_CHECKS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHECKS = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHECKS)
        End Set
    End Property

    Public Property TT_CHILD As String Implements IRepository.TT_CHILD
        Get
            Return _TT_CHILD
        End Get
        Set(value As String)
            If String.Equals(_TT_CHILD, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHILD = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHILD)
        End Set
    End Property

    ''' <summary>
    ''' TT_CHILD and TT_CHILDREN are separate captions with separate notifications. Changing the
    ''' singular form does not refresh a binding on the plural form, or the other way round.
    ''' </summary>
    Public Property TT_CHILDREN As String Implements IRepository.TT_CHILDREN
        Get
            Return _TT_CHILDREN
        End Get
        Set(value As String)
            If String.Equals(_TT_CHILDREN, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CHILDREN = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CHILDREN)
        End Set
    End Property

    Public Property TT_CITY As String Implements IRepository.TT_CITY
        Get
            Return _TT_CITY
        End Get
        Set(value As String)
            If String.Equals(_TT_CITY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CITY = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CITY)
        End Set
    End Property

    Public Property TT_CLEAR As String Implements IRepository.TT_CLEAR
        Get
            Return _TT_CLEAR
        End Get
        Set(value As String)
            If String.Equals(_TT_CLEAR, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CLEAR = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CLEAR)
        End Set
    End Property

    ''' <summary>
    ''' TT_CLEAR, TT_CLEARALL and TT_CLEARALLMENUITEMCOUNTERS each raise only their own name. A
    ''' shared prefix in the names creates no link between them.
    ''' </summary>
    Public Property TT_CLEARALL As String Implements IRepository.TT_CLEARALL
        Get
            Return _TT_CLEARALL
        End Get
        Set(value As String)
            If String.Equals(_TT_CLEARALL, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CLEARALL = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CLEARALL)
        End Set
    End Property

    Public Property TT_CLEARALLMENUITEMCOUNTERS As String Implements IRepository.TT_CLEARALLMENUITEMCOUNTERS
        Get
            Return _TT_CLEARALLMENUITEMCOUNTERS
        End Get
        Set(value As String)
            ' An unchanged long caption still has to be compared character by character before
            ' this check returns. The cost grows with the text's length, yet no event results.
            If String.Equals(_TT_CLEARALLMENUITEMCOUNTERS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CLEARALLMENUITEMCOUNTERS = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CLEARALLMENUITEMCOUNTERS)
        End Set
    End Property

    ''' <summary>
    ''' The caption may hold any characters, including quotes and line breaks. The property stores
    ''' them unchanged, and any escaping is left to whatever displays the text.
    ''' </summary>
    Public Property TT_CLICKADDTOADDANEWADDRESS As String Implements IRepository.TT_CLICKADDTOADDANEWADDRESS
        Get
            Return _TT_CLICKADDTOADDANEWADDRESS
        End Get
        Set(value As String)
            If String.Equals(_TT_CLICKADDTOADDANEWADDRESS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CLICKADDTOADDANEWADDRESS = value
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CLICKADDTOADDANEWADDRESS)
        End Set
    End Property

    ''' <summary>
    ''' The field name, the property name and the PropertyNames entry must all spell this long name
    ''' identically. If the constant were misspelled while the field matched, the field would change
    ''' but the screen would not refresh.
    ''' </summary>
    Public Property TT_CLICKDELETETODELETETHESELECTEDADDRESS As String Implements IRepository.TT_CLICKDELETETODELETETHESELECTEDADDRESS
        Get
            Return _TT_CLICKDELETETODELETETHESELECTEDADDRESS
        End Get
        Set(value As String)
            ' When this returns, the field and every binding on this caption stay exactly as they
            ' were, so the long caption is redrawn only after text that really differs.
            If String.Equals(_TT_CLICKDELETETODELETETHESELECTEDADDRESS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_CLICKDELETETODELETETHESELECTEDADDRESS = value
            ' This notification is the only signal bound views receive for this caption, so the
            ' constant must name this exact property for the new text to appear.
            NotifyPropertyChanged(DalneTra.PropertyNames.TT_CLICKDELETETODELETETHESELECTEDADDRESS)
        End Set
    End Property

End Class
