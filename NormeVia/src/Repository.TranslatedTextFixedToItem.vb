' Keeps a set of text values as string properties, each backed by its own field, on a class that
' implements INotifyPropertyChanged so bound views can follow the texts. Every setter runs the
' same steps in the same order. It compares the incoming text with the stored one by ordinal rules
' and leaves if they are equal. Otherwise it stores the text, then passes the matching member of
' KnownPropertyChangedArgs to OnPropertyChanged. No property reads or writes another property's
' field, so the only path the properties share is that notification call. Callers that reach a
' property through IRepository run the same accessors as callers using Repository directly.
Imports System.ComponentModel
Imports DalneTra

Partial Public Class Repository
    Implements IRepository, INotifyPropertyChanged

    ''' <summary>
    ''' Every property in this class follows one pattern: return the field, skip equal values, store
    ''' the new value, then notify. Each property also implements the IRepository member of the same
    ''' name. Renaming one side without the other fails to compile, so change both together.
    ''' </summary>
    Public Property TT_FIXEDAMOUNT As String Implements IRepository.TT_FIXEDAMOUNT
        Get
            ' The getter has no side effects and does no copying or formatting. It hands back
            ' whatever the field holds, so bindings may read it as often as they like. Because
            ' .NET strings are immutable, a caller cannot alter the stored text through the
            ' returned reference.
            Return _TT_FIXEDAMOUNT
        End Get
        Set(value As String)
            ' Ordinal comparison is case-sensitive and ignores culture, so "Total" and "total"
            ' count as different texts and raise a change. Two Nothing values compare equal, so
            ' clearing an already empty text raises nothing. Nothing and "" compare unequal, so
            ' moving between them does raise a change.
            If String.Equals(_TT_FIXEDAMOUNT, value, StringComparison.Ordinal) Then
                ' Leaving here skips both the write and the notification, so the code after End If
                ' runs only for a real change. Assigning "Total" to a property that already holds
                ' "Total" costs one comparison and produces no event.
                Return
            End If
            ' The field is written before the notification goes out. A screen that reads the
            ' property inside its handler then gets the new text. Swapping these two lines would
            ' refresh the screen with the old text.
            _TT_FIXEDAMOUNT = value
            ' The argument must match this property. If a copied block keeps another property's
            ' argument, this field changes but screens bound to this property do not refresh.
            OnPropertyChanged(KnownPropertyChangedArgs.TT_FIXEDAMOUNT)
        End Set
    End Property
    ''' <summary>
    ''' The static String.Equals is used rather than calling Equals on the field, because an
    ''' instance call on a field holding Nothing would throw. The static form accepts Nothing on
    ''' either side, so a caller may pass Nothing to clear this text.
    ''' </summary>
    Public Property TT_FIXEDDISCOUNT As String Implements IRepository.TT_FIXEDDISCOUNT
        Get
            Return _TT_FIXEDDISCOUNT
        End Get
        Set(value As String)
            ' No trimming happens before the compare, so surrounding spaces count. With "Discount"
            ' stored, assigning "Discount " is unequal, so it is stored with its trailing space
            ' and a change is raised.
            If String.Equals(_TT_FIXEDDISCOUNT, value, StringComparison.Ordinal) Then
                Return
            End If
            ' The value is stored exactly as received, with no trimming, length check or
            ' formatting, so readers and bound screens get the caller's text unaltered.
            _TT_FIXEDDISCOUNT = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_FIXEDDISCOUNT)
        End Set
    End Property
    ''' <summary>
    ''' Singular and plural texts are separate properties with separate fields and notifications.
    ''' Setting TT_FIXEDDISCOUNT does not change or announce TT_FIXEDDISCOUNTS, so a screen showing
    ''' both needs both set.
    ''' </summary>
    Public Property TT_FIXEDDISCOUNTS As String Implements IRepository.TT_FIXEDDISCOUNTS
        Get
            Return _TT_FIXEDDISCOUNTS
        End Get
        Set(value As String)
            ' Worked case: with "Discounts" stored, assigning "DISCOUNTS" gives an equal first
            ' character, then 'i' against 'I', which is unequal under ordinal rules. The setter
            ' therefore goes on to store the upper-case text and raise the change.
            If String.Equals(_TT_FIXEDDISCOUNTS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_FIXEDDISCOUNTS = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_FIXEDDISCOUNTS)
        End Set
    End Property
    ''' <summary>
    ''' Because of Implements, a caller holding an IRepository reference and one holding a
    ''' Repository reference run this same accessor, so both paths get the equality check and the
    ''' notification.
    ''' </summary>
    Public Property TT_FOCUSTHEQRCODEANDTOUCH As String Implements IRepository.TT_FOCUSTHEQRCODEANDTOUCH
        Get
            Return _TT_FOCUSTHEQRCODEANDTOUCH
        End Get
        Set(value As String)
            ' Ordinal comparison works on UTF-16 code units without normalizing them. An accented
            ' letter written as one precomposed character therefore differs from the same letter
            ' built from a base letter plus a combining mark, even though both look alike.
            ' Swapping one form for the other stores the new text and raises a change.
            If String.Equals(_TT_FOCUSTHEQRCODEANDTOUCH, value, StringComparison.Ordinal) Then
                Return
            End If
            ' The check must come before this write. If the field were written first, the compare
            ' would always find equal values and no notification would ever go out.
            _TT_FOCUSTHEQRCODEANDTOUCH = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_FOCUSTHEQRCODEANDTOUCH)
        End Set
    End Property
    Public Property TT_FOREIGNCURRENCYTRANSACTION As String Implements IRepository.TT_FOREIGNCURRENCYTRANSACTION
        Get
            Return _TT_FOREIGNCURRENCYTRANSACTION
        End Get
        Set(value As String)
            ' If a handler reacting to this change assigns the same text again, that nested set
            ' stops at this check because the field already holds the new text. The handler
            ' therefore does not start a chain of repeated notifications.
            If String.Equals(_TT_FOREIGNCURRENCYTRANSACTION, value, StringComparison.Ordinal) Then
                Return
            End If
            ' If the notification on the next line throws, this assignment has already taken
            ' effect. The property keeps the new text even though the set ends with an exception.
            _TT_FOREIGNCURRENCYTRANSACTION = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_FOREIGNCURRENCYTRANSACTION)
        End Set
    End Property
    Public Property TT_FOREIGNEXCHANGETRANSACTION As String Implements IRepository.TT_FOREIGNEXCHANGETRANSACTION
        Get
            Return _TT_FOREIGNEXCHANGETRANSACTION
        End Get
        Set(value As String)
            ' A handler that assigns a different text to this property during the notification
            ' starts a nested set before this one returns. The field then ends up holding the
            ' handler's text, not the one this call stored.
            If String.Equals(_TT_FOREIGNEXCHANGETRANSACTION, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_FOREIGNEXCHANGETRANSACTION = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_FOREIGNEXCHANGETRANSACTION)
        End Set
    End Property
    Public Property TT_FREE As String Implements IRepository.TT_FREE
        Get
            Return _TT_FREE
        End Get
        Set(value As String)
            ' The equality test is the only filter on input. Any text, whether empty, very long or
            ' differing by a single character, passes through as soon as it is unequal to the
            ' stored value.
            If String.Equals(_TT_FREE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_FREE = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_FREE)
        End Set
    End Property
    ''' <summary>
    ''' Worked count: starting from "A", assigning "B", then "B" again, then "A" reaches
    ''' OnPropertyChanged twice, once for each actual change. The repeated "B" is dropped at the
    ''' check.
    ''' </summary>
    Public Property TT_GETFOLIOS As String Implements IRepository.TT_GETFOLIOS
        Get
            Return _TT_GETFOLIOS
        End Get
        Set(value As String)
            If String.Equals(_TT_GETFOLIOS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GETFOLIOS = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GETFOLIOS)
        End Set
    End Property
    Public Property TT_GETRESERVATIONS As String Implements IRepository.TT_GETRESERVATIONS
        Get
            Return _TT_GETRESERVATIONS
        End Get
        Set(value As String)
            If String.Equals(_TT_GETRESERVATIONS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GETRESERVATIONS = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GETRESERVATIONS)
        End Set
    End Property
    ''' <summary>
    ''' TT_GIFTCARD and the properties whose names begin with it, such as TT_GIFTCARDS and
    ''' TT_GIFTCARDCASHOUT, each keep their own field. No setter here reads, copies or derives one
    ''' of these texts from another, so each must be assigned on its own.
    ''' </summary>
    Public Property TT_GIFTCARD As String Implements IRepository.TT_GIFTCARD
        Get
            Return _TT_GIFTCARD
        End Get
        Set(value As String)
            If String.Equals(_TT_GIFTCARD, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GIFTCARD = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GIFTCARD)
        End Set
    End Property
    Public Property TT_GIFTCARDCASHOUT As String Implements IRepository.TT_GIFTCARDCASHOUT
        Get
            Return _TT_GIFTCARDCASHOUT
        End Get
        Set(value As String)
            If String.Equals(_TT_GIFTCARDCASHOUT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GIFTCARDCASHOUT = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GIFTCARDCASHOUT)
        End Set
    End Property
    Public Property TT_GIFTCARDRETURN As String Implements IRepository.TT_GIFTCARDRETURN
        Get
            Return _TT_GIFTCARDRETURN
        End Get
        Set(value As String)
            If String.Equals(_TT_GIFTCARDRETURN, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GIFTCARDRETURN = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GIFTCARDRETURN)
        End Set
    End Property
    Public Property TT_GIFTCARDS As String Implements IRepository.TT_GIFTCARDS
        Get
            Return _TT_GIFTCARDS
        End Get
        Set(value As String)
            If String.Equals(_TT_GIFTCARDS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GIFTCARDS = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GIFTCARDS)
        End Set
    End Property
    Public Property TT_GIFTCARDSERVICE As String Implements IRepository.TT_GIFTCARDSERVICE
        Get
            Return _TT_GIFTCARDSERVICE
        End Get
        Set(value As String)
            If String.Equals(_TT_GIFTCARDSERVICE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GIFTCARDSERVICE = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GIFTCARDSERVICE)
        End Set
    End Property
    Public Property TT_GIFTCARDSTATUS As String Implements IRepository.TT_GIFTCARDSTATUS
        Get
            Return _TT_GIFTCARDSTATUS
        End Get
        Set(value As String)
            If String.Equals(_TT_GIFTCARDSTATUS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GIFTCARDSTATUS = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GIFTCARDSTATUS)
        End Set
    End Property
    Public Property TT_GIFTCARDTRANSACTION As String Implements IRepository.TT_GIFTCARDTRANSACTION
        Get
            Return _TT_GIFTCARDTRANSACTION
        End Get
        Set(value As String)
            If String.Equals(_TT_GIFTCARDTRANSACTION, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GIFTCARDTRANSACTION = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GIFTCARDTRANSACTION)
        End Set
    End Property
    Public Property TT_GIFTCERTIFICATE As String Implements IRepository.TT_GIFTCERTIFICATE
        Get
            Return _TT_GIFTCERTIFICATE
        End Get
        Set(value As String)
            If String.Equals(_TT_GIFTCERTIFICATE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GIFTCERTIFICATE = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GIFTCERTIFICATE)
        End Set
    End Property
    Public Property TT_GIFTCERTIFICATES As String Implements IRepository.TT_GIFTCERTIFICATES
        Get
            Return _TT_GIFTCERTIFICATES
        End Get
        Set(value As String)
            If String.Equals(_TT_GIFTCERTIFICATES, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GIFTCERTIFICATES = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GIFTCERTIFICATES)
        End Set
    End Property
    Public Property TT_GRANDTOTAL As String Implements IRepository.TT_GRANDTOTAL
        Get
            ' Reading the property never reaches OnPropertyChanged; only a setter that gets past
            ' the equality check does. A screen that reads this value repeatedly therefore causes
            ' no events.
            Return _TT_GRANDTOTAL
        End Get
        Set(value As String)
            If String.Equals(_TT_GRANDTOTAL, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GRANDTOTAL = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GRANDTOTAL)
        End Set
    End Property
    Public Property TT_GRATUITIES As String Implements IRepository.TT_GRATUITIES
        Get
            Return _TT_GRATUITIES
        End Get
        Set(value As String)
            If String.Equals(_TT_GRATUITIES, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GRATUITIES = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GRATUITIES)
        End Set
    End Property
    Public Property TT_GRATUITY As String Implements IRepository.TT_GRATUITY
        Get
            Return _TT_GRATUITY
        End Get
        Set(value As String)
            If String.Equals(_TT_GRATUITY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GRATUITY = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GRATUITY)
        End Set
    End Property
    Public Property TT_GRATUITYDETAILS As String Implements IRepository.TT_GRATUITYDETAILS
        Get
            Return _TT_GRATUITYDETAILS
        End Get
        Set(value As String)
            If String.Equals(_TT_GRATUITYDETAILS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GRATUITYDETAILS = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GRATUITYDETAILS)
        End Set
    End Property
    Public Property TT_GUEST As String Implements IRepository.TT_GUEST
        Get
            Return _TT_GUEST
        End Get
        Set(value As String)
            If String.Equals(_TT_GUEST, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GUEST = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GUEST)
        End Set
    End Property
    ''' <summary>
    ''' TT_GUESTCHECK2 to TT_GUESTCHECK5 are independent properties with no shared state. Changing
    ''' one raises a change only for that one.
    ''' </summary>
    Public Property TT_GUESTCHECK2 As String Implements IRepository.TT_GUESTCHECK2
        Get
            Return _TT_GUESTCHECK2
        End Get
        Set(value As String)
            If String.Equals(_TT_GUESTCHECK2, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GUESTCHECK2 = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GUESTCHECK2)
        End Set
    End Property
    Public Property TT_GUESTCHECK3 As String Implements IRepository.TT_GUESTCHECK3
        Get
            Return _TT_GUESTCHECK3
        End Get
        Set(value As String)
            If String.Equals(_TT_GUESTCHECK3, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GUESTCHECK3 = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GUESTCHECK3)
        End Set
    End Property
    Public Property TT_GUESTCHECK4 As String Implements IRepository.TT_GUESTCHECK4
        Get
            Return _TT_GUESTCHECK4
        End Get
        Set(value As String)
            If String.Equals(_TT_GUESTCHECK4, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GUESTCHECK4 = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GUESTCHECK4)
        End Set
    End Property
    Public Property TT_GUESTCHECK5 As String Implements IRepository.TT_GUESTCHECK5
        Get
            Return _TT_GUESTCHECK5
        End Get
        Set(value As String)
            If String.Equals(_TT_GUESTCHECK5, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GUESTCHECK5 = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GUESTCHECK5)
        End Set
    End Property
    Public Property TT_GUESTNAME As String Implements IRepository.TT_GUESTNAME
        Get
            Return _TT_GUESTNAME
        End Get
        Set(value As String)
            ' A text equal in content but held in a different String instance, such as one built
            ' at run time, still counts as equal. The comparison looks at characters, not at
            ' references, so no change is raised.
            If String.Equals(_TT_GUESTNAME, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GUESTNAME = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GUESTNAME)
        End Set
    End Property
    Public Property TT_GUESTS As String Implements IRepository.TT_GUESTS
        Get
            Return _TT_GUESTS
        End Get
        Set(value As String)
            If String.Equals(_TT_GUESTS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_GUESTS = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_GUESTS)
        End Set
    End Property
    Public Property TT_HELP As String Implements IRepository.TT_HELP
        Get
            Return _TT_HELP
        End Get
        Set(value As String)
            If String.Equals(_TT_HELP, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_HELP = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_HELP)
        End Set
    End Property
    Public Property TT_HIDE As String Implements IRepository.TT_HIDE
        Get
            Return _TT_HIDE
        End Get
        Set(value As String)
            If String.Equals(_TT_HIDE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_HIDE = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_HIDE)
        End Set
    End Property
    Public Property TT_HIDEBUTTON As String Implements IRepository.TT_HIDEBUTTON
        Get
            Return _TT_HIDEBUTTON
        End Get
        Set(value As String)
            If String.Equals(_TT_HIDEBUTTON, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_HIDEBUTTON = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_HIDEBUTTON)
        End Set
    End Property
    Public Property TT_HOLDALL As String Implements IRepository.TT_HOLDALL
        Get
            Return _TT_HOLDALL
        End Get
        Set(value As String)
            If String.Equals(_TT_HOLDALL, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_HOLDALL = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_HOLDALL)
        End Set
    End Property
    ''' <summary>
    ''' Assigning TT_HOLDALL and then TT_HOLDITEM reaches OnPropertyChanged twice, in that order.
    ''' Nothing here batches or merges changes to several properties.
    ''' </summary>
    Public Property TT_HOLDITEM As String Implements IRepository.TT_HOLDITEM
        Get
            Return _TT_HOLDITEM
        End Get
        Set(value As String)
            If String.Equals(_TT_HOLDITEM, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_HOLDITEM = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_HOLDITEM)
        End Set
    End Property
    Public Property TT_HOT As String Implements IRepository.TT_HOT
        Get
            Return _TT_HOT
        End Get
        Set(value As String)
            If String.Equals(_TT_HOT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_HOT = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_HOT)
        End Set
    End Property
    Public Property TT_HOUR As String Implements IRepository.TT_HOUR
        Get
            Return _TT_HOUR
        End Get
        Set(value As String)
            ' The text is held as a String with no numeric parsing, so "1" and "01" are different
            ' values. Switching between them stores the new text and raises a change, even though
            ' both read as the same number.
            If String.Equals(_TT_HOUR, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_HOUR = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_HOUR)
        End Set
    End Property
    ''' <summary>
    ''' TT_HOUR, TT_HOURS and TT_HOURSWORKED are likewise stored and announced separately. Updating
    ''' one leaves the other two as they were.
    ''' </summary>
    Public Property TT_HOURS As String Implements IRepository.TT_HOURS
        Get
            Return _TT_HOURS
        End Get
        Set(value As String)
            If String.Equals(_TT_HOURS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_HOURS = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_HOURS)
        End Set
    End Property
    Public Property TT_HOURSWORKED As String Implements IRepository.TT_HOURSWORKED
        Get
            Return _TT_HOURSWORKED
        End Get
        Set(value As String)
            If String.Equals(_TT_HOURSWORKED, value, StringComparison.Ordinal) Then
                Return
            End If
            ' The call is made directly, so this setter does not return until OnPropertyChanged
            ' does. Any time spent by listeners is added to every assignment that changes the
            ' text.
            _TT_HOURSWORKED = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_HOURSWORKED)
        End Set
    End Property
    ''' <summary>
    ''' Long texts go through the same single comparison, and there is no length limit. A full
    ''' sentence is stored and announced the same way as a one-word label.
    ''' </summary>
    Public Property TT_IAGREETOCHARGETHEABOVETOTAL As String Implements IRepository.TT_IAGREETOCHARGETHEABOVETOTAL
        Get
            Return _TT_IAGREETOCHARGETHEABOVETOTAL
        End Get
        Set(value As String)
            If String.Equals(_TT_IAGREETOCHARGETHEABOVETOTAL, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_IAGREETOCHARGETHEABOVETOTAL = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_IAGREETOCHARGETHEABOVETOTAL)
        End Set
    End Property
    Public Property TT_IMAGEONLY As String Implements IRepository.TT_IMAGEONLY
        Get
            Return _TT_IMAGEONLY
        End Get
        Set(value As String)
            If String.Equals(_TT_IMAGEONLY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_IMAGEONLY = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_IMAGEONLY)
        End Set
    End Property
    Public Property TT_IN As String Implements IRepository.TT_IN
        Get
            Return _TT_IN
        End Get
        Set(value As String)
            If String.Equals(_TT_IN, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_IN = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_IN)
        End Set
    End Property
    Public Property TT_INCLUDETAX As String Implements IRepository.TT_INCLUDETAX
        Get
            Return _TT_INCLUDETAX
        End Get
        Set(value As String)
            If String.Equals(_TT_INCLUDETAX, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_INCLUDETAX = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_INCLUDETAX)
        End Set
    End Property
    Public Property TT_INCOMINGCALL As String Implements IRepository.TT_INCOMINGCALL
        Get
            Return _TT_INCOMINGCALL
        End Get
        Set(value As String)
            If String.Equals(_TT_INCOMINGCALL, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_INCOMINGCALL = value
            ' Because the comparison ignores culture, the decision for a given pair of texts does
            ' not depend on the current thread culture. The same old and new values give the same
            ' outcome on every machine and every thread.
            OnPropertyChanged(KnownPropertyChangedArgs.TT_INCOMINGCALL)
        End Set
    End Property
    Public Property TT_INFO As String Implements IRepository.TT_INFO
        Get
            Return _TT_INFO
        End Get
        Set(value As String)
            If String.Equals(_TT_INFO, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_INFO = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_INFO)
        End Set
    End Property
    ''' <summary>
    ''' This holds a plain String with the same checks as every other property here. There is no
    ''' format validation, so any text the caller passes is accepted and stored.
    ''' </summary>
    Public Property TT_INSTALLATIONID As String Implements IRepository.TT_INSTALLATIONID
        Get
            Return _TT_INSTALLATIONID
        End Get
        Set(value As String)
            If String.Equals(_TT_INSTALLATIONID, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_INSTALLATIONID = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_INSTALLATIONID)
        End Set
    End Property
    Public Property TT_INSUFFICIENTQUANTITY As String Implements IRepository.TT_INSUFFICIENTQUANTITY
        Get
            Return _TT_INSUFFICIENTQUANTITY
        End Get
        Set(value As String)
            If String.Equals(_TT_INSUFFICIENTQUANTITY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_INSUFFICIENTQUANTITY = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_INSUFFICIENTQUANTITY)
        End Set
    End Property
    ''' <summary>
    ''' The setter gives the caller no sign of whether anything changed, because a dropped equal
    ''' value and a stored new one look the same from outside. Code that needs to know must compare
    ''' with the getter before assigning.
    ''' </summary>
    Public Property TT_INUSE As String Implements IRepository.TT_INUSE
        Get
            Return _TT_INUSE
        End Get
        Set(value As String)
            If String.Equals(_TT_INUSE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_INUSE = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_INUSE)
        End Set
    End Property
    Public Property TT_INVALID As String Implements IRepository.TT_INVALID
        Get
            Return _TT_INVALID
        End Get
        Set(value As String)
            If String.Equals(_TT_INVALID, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_INVALID = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_INVALID)
        End Set
    End Property
    Public Property TT_INVALIDADDRESS As String Implements IRepository.TT_INVALIDADDRESS
        Get
            Return _TT_INVALIDADDRESS
        End Get
        Set(value As String)
            If String.Equals(_TT_INVALIDADDRESS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_INVALIDADDRESS = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_INVALIDADDRESS)
        End Set
    End Property
    Public Property TT_INVALIDPHONE As String Implements IRepository.TT_INVALIDPHONE
        Get
            Return _TT_INVALIDPHONE
        End Get
        Set(value As String)
            If String.Equals(_TT_INVALIDPHONE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_INVALIDPHONE = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_INVALIDPHONE)
        End Set
    End Property
    Public Property TT_INVALIDPLU As String Implements IRepository.TT_INVALIDPLU
        Get
            Return _TT_INVALIDPLU
        End Get
        Set(value As String)
            If String.Equals(_TT_INVALIDPLU, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_INVALIDPLU = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_INVALIDPLU)
        End Set
    End Property
    Public Property TT_INVENTORY As String Implements IRepository.TT_INVENTORY
        Get
            Return _TT_INVENTORY
        End Get
        Set(value As String)
            If String.Equals(_TT_INVENTORY, value, StringComparison.Ordinal) Then
                Return
            End If
            ' Only assignment through the property raises the change. A direct write to the field
            ' changes what the getter returns but calls nothing, so no listener hears of it.
            _TT_INVENTORY = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_INVENTORY)
        End Set
    End Property
    Public Property TT_INVENTORYCOUNT As String Implements IRepository.TT_INVENTORYCOUNT
        Get
            Return _TT_INVENTORYCOUNT
        End Get
        Set(value As String)
            If String.Equals(_TT_INVENTORYCOUNT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_INVENTORYCOUNT = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_INVENTORYCOUNT)
        End Set
    End Property
    Public Property TT_INVENTORYSHRINKAGE As String Implements IRepository.TT_INVENTORYSHRINKAGE
        Get
            Return _TT_INVENTORYSHRINKAGE
        End Get
        Set(value As String)
            If String.Equals(_TT_INVENTORYSHRINKAGE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_INVENTORYSHRINKAGE = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_INVENTORYSHRINKAGE)
        End Set
    End Property
    Public Property TT_INVENTORYISRECALCULATED As String Implements IRepository.TT_INVENTORYISRECALCULATED
        Get
            Return _TT_INVENTORYISRECALCULATED
        End Get
        Set(value As String)
            If String.Equals(_TT_INVENTORYISRECALCULATED, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_INVENTORYISRECALCULATED = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_INVENTORYISRECALCULATED)
        End Set
    End Property
    Public Property TT_INVENTORYUSAGE As String Implements IRepository.TT_INVENTORYUSAGE
        Get
            Return _TT_INVENTORYUSAGE
        End Get
        Set(value As String)
            If String.Equals(_TT_INVENTORYUSAGE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_INVENTORYUSAGE = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_INVENTORYUSAGE)
        End Set
    End Property
    Public Property TT_ISSUED As String Implements IRepository.TT_ISSUED
        Get
            Return _TT_ISSUED
        End Get
        Set(value As String)
            If String.Equals(_TT_ISSUED, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_ISSUED = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_ISSUED)
        End Set
    End Property
    Public Property TT_ITEMNAME As String Implements IRepository.TT_ITEMNAME
        Get
            Return _TT_ITEMNAME
        End Get
        Set(value As String)
            If String.Equals(_TT_ITEMNAME, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_ITEMNAME = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_ITEMNAME)
        End Set
    End Property
    Public Property TT_ITEMNAMECONTAINS As String Implements IRepository.TT_ITEMNAMECONTAINS
        Get
            Return _TT_ITEMNAMECONTAINS
        End Get
        Set(value As String)
            If String.Equals(_TT_ITEMNAMECONTAINS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_ITEMNAMECONTAINS = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_ITEMNAMECONTAINS)
        End Set
    End Property
    Public Property TT_ITEMNOTES As String Implements IRepository.TT_ITEMNOTES
        Get
            Return _TT_ITEMNOTES
        End Get
        Set(value As String)
            If String.Equals(_TT_ITEMNOTES, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_ITEMNOTES = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_ITEMNOTES)
        End Set
    End Property
    Public Property TT_ITEMOUTOFSTOCK As String Implements IRepository.TT_ITEMOUTOFSTOCK
        Get
            Return _TT_ITEMOUTOFSTOCK
        End Get
        Set(value As String)
            If String.Equals(_TT_ITEMOUTOFSTOCK, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_ITEMOUTOFSTOCK = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_ITEMOUTOFSTOCK)
        End Set
    End Property
    Public Property TT_ITEMPLUSTARTSWITH As String Implements IRepository.TT_ITEMPLUSTARTSWITH
        Get
            Return _TT_ITEMPLUSTARTSWITH
        End Get
        Set(value As String)
            If String.Equals(_TT_ITEMPLUSTARTSWITH, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_ITEMPLUSTARTSWITH = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_ITEMPLUSTARTSWITH)
        End Set
    End Property
    ''' <summary>
    ''' Stored as text with no numeric conversion or rounding. "1.50" and "1.5" are different
    ''' strings, so moving from one to the other is stored and announced.
    ''' </summary>
    Public Property TT_ITEMPRICE As String Implements IRepository.TT_ITEMPRICE
        Get
            Return _TT_ITEMPRICE
        End Get
        Set(value As String)
            If String.Equals(_TT_ITEMPRICE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_ITEMPRICE = value
            OnPropertyChanged(KnownPropertyChangedArgs.TT_ITEMPRICE)
        End Set
    End Property
End Class
