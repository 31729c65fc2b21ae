' Keeps a block of display texts on Repository as String properties, each also fulfilling the
' IRepository member of the same name, so callers holding either the class or the interface reach
' one shared field. Reads hand back the field directly. Writes pass through one guard, store and
' notify sequence that ends in RaisePropertyChanged with the property's own name. Listeners
' registered through INotifyPropertyChanged, from the imported System.ComponentModel namespace,
' get one event for each text that actually changed, in the order the assignments run. No property
' reads, writes or notifies for another, so the texts can be filled in any order.
Imports System.ComponentModel

Partial Public Class Repository
    Implements INotifyPropertyChanged, IRepository

    ''' <summary>
    ''' Every text property below uses the same setter steps in the same order: compare, store,
    ''' notify. A new text should keep that order and pass the property's own name, not the field's,
    ''' to RaisePropertyChanged.
    ''' </summary>
    Public Property TT_OPENPREAUTH As String Implements IRepository.TT_OPENPREAUTH
        Get
            ' The stored value is returned as is, with no fallback text substituted, so a text
            ' that was never assigned reads as Nothing.
            Return _TT_OPENPREAUTH
        End Get
        Set(Value As String)
            ' Ordinal comparison is case-sensitive and ignores culture. Replacing "PAID" with
            ' "Paid" therefore counts as a change and raises the event, and so does adding a
            ' trailing space. The shared String.Equals accepts Nothing on either side. Nothing to
            ' Nothing returns early, but Nothing to "" is treated as a change and notifies.
            ' Because equal values return here, assigning the same set of texts a second time
            ' raises no events, and only texts that really differ make bound screens refresh.
            If String.Equals(_TT_OPENPREAUTH, Value, StringComparison.Ordinal) Then Return
            ' The field is written before the notification, so a handler that reads TT_OPENPREAUTH
            ' during the event already gets the new text. Swapping this line with the next would
            ' give listeners the old value.
            _TT_OPENPREAUTH = Value
            ' NameOf keeps the notified name tied to the property, so a rename updates both. A
            ' literal string would silently stop bound views from refreshing after a rename.
            RaisePropertyChanged(NameOf(TT_OPENPREAUTH))
        End Set
    End Property

    ''' <summary>
    ''' Shares a prefix with TT_OPENPREAUTH but nothing else. Its setter writes only its own field
    ''' and names only itself, so assigning either text leaves the other's listeners quiet.
    ''' </summary>
    Public Property TT_OPENPREAUTHCOUNT As String Implements IRepository.TT_OPENPREAUTHCOUNT
        Get
            ' The getter does no lookup or formatting, so a bound view can read it on every
            ' refresh without side effects or extra events.
            Return _TT_OPENPREAUTHCOUNT
        End Get
        Set(Value As String)
            ' The guard must read the old field before the store below. Comparing after the write
            ' would always find the two strings equal, so the event would never fire.
            If String.Equals(_TT_OPENPREAUTHCOUNT, Value, StringComparison.Ordinal) Then Return
            _TT_OPENPREAUTHCOUNT = Value
            ' If a handler of this event assigns TT_OPENPREAUTHCOUNT again with the same text, the
            ' guard returns at once, so no second event nests inside the first.
            RaisePropertyChanged(NameOf(TT_OPENPREAUTHCOUNT))
        End Set
    End Property

    Public Property TT_OPENPREAUTHREPORT As String Implements IRepository.TT_OPENPREAUTHREPORT
        Get
            Return _TT_OPENPREAUTHREPORT
        End Get
        Set(Value As String)
            ' Example: the field holds "Report" and "Report" is assigned, so Equals returns True
            ' and nothing else runs. Assigning "Reports" instead passes the guard, stores the
            ' longer text and notifies.
            If String.Equals(_TT_OPENPREAUTHREPORT, Value, StringComparison.Ordinal) Then Return
            ' Should a PropertyChanged handler throw, this assignment has already taken effect, so
            ' the new text remains stored even though the notification did not finish.
            _TT_OPENPREAUTHREPORT = Value
            RaisePropertyChanged(NameOf(TT_OPENPREAUTHREPORT))
        End Set
    End Property

    ''' <summary>
    ''' Differs from TT_OPENPREAUTH only by a final S. NameOf gives the two properties distinct
    ''' names, so their events are told apart by the full name each carries.
    ''' </summary>
    Public Property TT_OPENPREAUTHS As String Implements IRepository.TT_OPENPREAUTHS
        Get
            Return _TT_OPENPREAUTHS
        End Get
        Set(Value As String)
            If String.Equals(_TT_OPENPREAUTHS, Value, StringComparison.Ordinal) Then Return
            _TT_OPENPREAUTHS = Value
            RaisePropertyChanged(NameOf(TT_OPENPREAUTHS))
        End Set
    End Property

    Public Property TT_OPENTABS As String Implements IRepository.TT_OPENTABS
        Get
            Return _TT_OPENTABS
        End Get
        Set(Value As String)
            If String.Equals(_TT_OPENTABS, Value, StringComparison.Ordinal) Then Return
            _TT_OPENTABS = Value
            ' Filling many texts in one pass raises one event for each text that differs from its
            ' stored value. Each event fires during that text's own assignment rather than being
            ' batched at the end.
            RaisePropertyChanged(NameOf(TT_OPENTABS))
        End Set
    End Property

    Public Property TT_OPENTHECAMERAAPPANDSCANTHEQRCODE As String Implements IRepository.TT_OPENTHECAMERAAPPANDSCANTHEQRCODE
        Get
            Return _TT_OPENTHECAMERAAPPANDSCANTHEQRCODE
        End Get
        Set(Value As String)
            If String.Equals(_TT_OPENTHECAMERAAPPANDSCANTHEQRCODE, Value, StringComparison.Ordinal) Then Return
            _TT_OPENTHECAMERAAPPANDSCANTHEQRCODE = Value
            ' NameOf yields the whole identifier without shortening, so any code that matches this
            ' event by name has to use the full "TT_OPENTHECAMERAAPPANDSCANTHEQRCODE" string.
            RaisePropertyChanged(NameOf(TT_OPENTHECAMERAAPPANDSCANTHEQRCODE))
        End Set
    End Property

    Public Property TT_OPTIONS As String Implements IRepository.TT_OPTIONS
        Get
            Return _TT_OPTIONS
        End Get
        Set(Value As String)
            ' TT_OPTIONS and TT_ORDEROPTIONS keep separate fields, so the same text may be stored
            ' in both, and each must be assigned on its own to change.
            If String.Equals(_TT_OPTIONS, Value, StringComparison.Ordinal) Then Return
            _TT_OPTIONS = Value
            RaisePropertyChanged(NameOf(TT_OPTIONS))
        End Set
    End Property

    Public Property TT_ORDER As String Implements IRepository.TT_ORDER
        Get
            Return _TT_ORDER
        End Get
        Set(Value As String)
            ' TT_ORDER, TT_ORDERS and every longer TT_ORDER name are separate members. "TT_ORDER"
            ' is a prefix of all their notified names, so a listener matching by prefix would
            ' react to every one of them.
            If String.Equals(_TT_ORDER, Value, StringComparison.Ordinal) Then Return
            _TT_ORDER = Value
            RaisePropertyChanged(NameOf(TT_ORDER))
        End Set
    End Property

    Public Property TT_ORDERDETAILS As String Implements IRepository.TT_ORDERDETAILS
        Get
            Return _TT_ORDERDETAILS
        End Get
        Set(Value As String)
            ' Ordinal equality compares every character code. Two texts that look alike on screen
            ' but use different Unicode forms of an accented letter therefore count as different
            ' and notify.
            If String.Equals(_TT_ORDERDETAILS, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERDETAILS = Value
            RaisePropertyChanged(NameOf(TT_ORDERDETAILS))
        End Set
    End Property

    ''' <summary>
    ''' Starts four ORDERENTRYSCREEN texts that share only a prefix. Each notifies under its own
    ''' name, and refreshing one never touches the other three.
    ''' </summary>
    Public Property TT_ORDERENTRYSCREENFUNCTIONBUTTONS As String Implements IRepository.TT_ORDERENTRYSCREENFUNCTIONBUTTONS
        Get
            Return _TT_ORDERENTRYSCREENFUNCTIONBUTTONS
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERENTRYSCREENFUNCTIONBUTTONS, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERENTRYSCREENFUNCTIONBUTTONS = Value
            RaisePropertyChanged(NameOf(TT_ORDERENTRYSCREENFUNCTIONBUTTONS))
        End Set
    End Property

    Public Property TT_ORDERENTRYSCREENSETTINGS As String Implements IRepository.TT_ORDERENTRYSCREENSETTINGS
        Get
            Return _TT_ORDERENTRYSCREENSETTINGS
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERENTRYSCREENSETTINGS, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERENTRYSCREENSETTINGS = Value
            ' Assigning Nothing after a real text passes the guard, clears the field and notifies,
            ' so a bound view is left with no text until a new one arrives.
            RaisePropertyChanged(NameOf(TT_ORDERENTRYSCREENSETTINGS))
        End Set
    End Property

    Public Property TT_ORDERENTRYSCREENSETTLEBUTTONS As String Implements IRepository.TT_ORDERENTRYSCREENSETTLEBUTTONS
        Get
            Return _TT_ORDERENTRYSCREENSETTLEBUTTONS
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERENTRYSCREENSETTLEBUTTONS, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERENTRYSCREENSETTLEBUTTONS = Value
            RaisePropertyChanged(NameOf(TT_ORDERENTRYSCREENSETTLEBUTTONS))
        End Set
    End Property

    Public Property TT_ORDERENTRYSCREENSUBMITBUTTON As String Implements IRepository.TT_ORDERENTRYSCREENSUBMITBUTTON
        Get
            Return _TT_ORDERENTRYSCREENSUBMITBUTTON
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERENTRYSCREENSUBMITBUTTON, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERENTRYSCREENSUBMITBUTTON = Value
            RaisePropertyChanged(NameOf(TT_ORDERENTRYSCREENSUBMITBUTTON))
        End Set
    End Property

    ''' <summary>
    ''' Despite the name, this holds a String like every other member here. Nothing derives it from
    ''' order data, and the setter accepts any text, including Nothing.
    ''' </summary>
    Public Property TT_ORDERHASTRANSACTIONS As String Implements IRepository.TT_ORDERHASTRANSACTIONS
        Get
            Return _TT_ORDERHASTRANSACTIONS
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERHASTRANSACTIONS, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERHASTRANSACTIONS = Value
            RaisePropertyChanged(NameOf(TT_ORDERHASTRANSACTIONS))
        End Set
    End Property

    Public Property TT_ORDERHISTORY As String Implements IRepository.TT_ORDERHISTORY
        Get
            Return _TT_ORDERHISTORY
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERHISTORY, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERHISTORY = Value
            RaisePropertyChanged(NameOf(TT_ORDERHISTORY))
        End Set
    End Property

    Public Property TT_ORDERID As String Implements IRepository.TT_ORDERID
        Get
            Return _TT_ORDERID
        End Get
        Set(Value As String)
            ' The text is compared as characters, not parsed as a number. So "007" and "7" count
            ' as different values here, and each swap between them notifies.
            If String.Equals(_TT_ORDERID, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERID = Value
            RaisePropertyChanged(NameOf(TT_ORDERID))
        End Set
    End Property

    Public Property TT_ORDERMANAGEMENT As String Implements IRepository.TT_ORDERMANAGEMENT
        Get
            Return _TT_ORDERMANAGEMENT
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERMANAGEMENT, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERMANAGEMENT = Value
            RaisePropertyChanged(NameOf(TT_ORDERMANAGEMENT))
        End Set
    End Property

    Public Property TT_ORDERMODIFIEDATANOTHERSTATION As String Implements IRepository.TT_ORDERMODIFIEDATANOTHERSTATION
        Get
            Return _TT_ORDERMODIFIEDATANOTHERSTATION
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERMODIFIEDATANOTHERSTATION, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERMODIFIEDATANOTHERSTATION = Value
            RaisePropertyChanged(NameOf(TT_ORDERMODIFIEDATANOTHERSTATION))
        End Set
    End Property

    Public Property TT_ORDERNAME As String Implements IRepository.TT_ORDERNAME
        Get
            Return _TT_ORDERNAME
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERNAME, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERNAME = Value
            RaisePropertyChanged(NameOf(TT_ORDERNAME))
        End Set
    End Property

    Public Property TT_ORDERNO As String Implements IRepository.TT_ORDERNO
        Get
            Return _TT_ORDERNO
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERNO, Value, StringComparison.Ordinal) Then Return
            ' TT_ORDERNO and TT_ORDERNUMBER are distinct members with distinct fields. Keeping
            ' their texts in step is up to whoever assigns them, since neither setter touches the
            ' other.
            _TT_ORDERNO = Value
            RaisePropertyChanged(NameOf(TT_ORDERNO))
        End Set
    End Property

    Public Property TT_ORDERNOTES As String Implements IRepository.TT_ORDERNOTES
        Get
            Return _TT_ORDERNOTES
        End Get
        Set(Value As String)
            ' Ordinal comparison also sees line endings. A carriage-return and line-feed pair
            ' replaced by a lone line feed counts as a change and notifies, even though the text
            ' looks the same.
            If String.Equals(_TT_ORDERNOTES, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERNOTES = Value
            RaisePropertyChanged(NameOf(TT_ORDERNOTES))
        End Set
    End Property

    ''' <summary>
    ''' This name keeps its mixed casing. NameOf yields "TT_OrderNotFound" exactly, so the notified
    ''' name differs from the all-capital form used by the surrounding texts.
    ''' </summary>
    Public Property TT_OrderNotFound As String Implements IRepository.TT_OrderNotFound
        Get
            Return _TT_OrderNotFound
        End Get
        Set(Value As String)
            ' Visual Basic identifiers ignore case, so no member spelled TT_ORDERNOTFOUND could be
            ' declared beside this one. References in any casing resolve to this property.
            If String.Equals(_TT_OrderNotFound, Value, StringComparison.Ordinal) Then Return
            _TT_OrderNotFound = Value
            ' A listener comparing names ordinally against "TT_ORDERNOTFOUND" would not match this
            ' event. The string to match is "TT_OrderNotFound", exactly as NameOf returns it.
            RaisePropertyChanged(NameOf(TT_OrderNotFound))
        End Set
    End Property

    Public Property TT_ORDERNUMBER As String Implements IRepository.TT_ORDERNUMBER
        Get
            Return _TT_ORDERNUMBER
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERNUMBER, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERNUMBER = Value
            RaisePropertyChanged(NameOf(TT_ORDERNUMBER))
        End Set
    End Property

    Public Property TT_ORDEROPTIONS As String Implements IRepository.TT_ORDEROPTIONS
        Get
            Return _TT_ORDEROPTIONS
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDEROPTIONS, Value, StringComparison.Ordinal) Then Return
            _TT_ORDEROPTIONS = Value
            RaisePropertyChanged(NameOf(TT_ORDEROPTIONS))
        End Set
    End Property

    Public Property TT_ORDERS As String Implements IRepository.TT_ORDERS
        Get
            Return _TT_ORDERS
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERS, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERS = Value
            RaisePropertyChanged(NameOf(TT_ORDERS))
        End Set
    End Property

    Public Property TT_ORDERSPLITINTO As String Implements IRepository.TT_ORDERSPLITINTO
        Get
            Return _TT_ORDERSPLITINTO
        End Get
        Set(Value As String)
            ' The setter reports nothing back about whether it changed anything. A caller that
            ' needs to know must compare before assigning or listen for the event.
            If String.Equals(_TT_ORDERSPLITINTO, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERSPLITINTO = Value
            RaisePropertyChanged(NameOf(TT_ORDERSPLITINTO))
        End Set
    End Property

    Public Property TT_ORDERSTHISTRIP As String Implements IRepository.TT_ORDERSTHISTRIP
        Get
            Return _TT_ORDERSTHISTRIP
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERSTHISTRIP, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERSTHISTRIP = Value
            RaisePropertyChanged(NameOf(TT_ORDERSTHISTRIP))
        End Set
    End Property

    Public Property TT_ORDERSTODAY As String Implements IRepository.TT_ORDERSTODAY
        Get
            Return _TT_ORDERSTODAY
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERSTODAY, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERSTODAY = Value
            RaisePropertyChanged(NameOf(TT_ORDERSTODAY))
        End Set
    End Property

    Public Property TT_ORDERSUMMARY As String Implements IRepository.TT_ORDERSUMMARY
        Get
            Return _TT_ORDERSUMMARY
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERSUMMARY, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERSUMMARY = Value
            RaisePropertyChanged(NameOf(TT_ORDERSUMMARY))
        End Set
    End Property

    Public Property TT_ORDERTOTAL As String Implements IRepository.TT_ORDERTOTAL
        Get
            Return _TT_ORDERTOTAL
        End Get
        Set(Value As String)
            ' Holds a String, not an amount. Nothing in this setter parses, rounds or formats
            ' numbers, so any text, numeric or not, is stored exactly as given.
            If String.Equals(_TT_ORDERTOTAL, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERTOTAL = Value
            RaisePropertyChanged(NameOf(TT_ORDERTOTAL))
        End Set
    End Property

    Public Property TT_ORDERTRANSFERRED As String Implements IRepository.TT_ORDERTRANSFERRED
        Get
            Return _TT_ORDERTRANSFERRED
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERTRANSFERRED, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERTRANSFERRED = Value
            RaisePropertyChanged(NameOf(TT_ORDERTRANSFERRED))
        End Set
    End Property

    Public Property TT_ORDERTYPE As String Implements IRepository.TT_ORDERTYPE
        Get
            Return _TT_ORDERTYPE
        End Get
        Set(Value As String)
            ' Example: TT_ORDERTYPE holds Nothing and receives "Type". Equals(Nothing, "Type") is
            ' False, so the field becomes "Type" and one event named "TT_ORDERTYPE" fires.
            ' Assigning "Type" again then stops at the guard.
            If String.Equals(_TT_ORDERTYPE, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERTYPE = Value
            RaisePropertyChanged(NameOf(TT_ORDERTYPE))
        End Set
    End Property

    Public Property TT_ORDERTYPES As String Implements IRepository.TT_ORDERTYPES
        Get
            Return _TT_ORDERTYPES
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERTYPES, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERTYPES = Value
            RaisePropertyChanged(NameOf(TT_ORDERTYPES))
        End Set
    End Property

    Public Property TT_ORDERVOIDS As String Implements IRepository.TT_ORDERVOIDS
        Get
            Return _TT_ORDERVOIDS
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORDERVOIDS, Value, StringComparison.Ordinal) Then Return
            _TT_ORDERVOIDS = Value
            RaisePropertyChanged(NameOf(TT_ORDERVOIDS))
        End Set
    End Property

    Public Property TT_ORIGINALQUANTITY As String Implements IRepository.TT_ORIGINALQUANTITY
        Get
            Return _TT_ORIGINALQUANTITY
        End Get
        Set(Value As String)
            If String.Equals(_TT_ORIGINALQUANTITY, Value, StringComparison.Ordinal) Then Return
            _TT_ORIGINALQUANTITY = Value
            RaisePropertyChanged(NameOf(TT_ORIGINALQUANTITY))
        End Set
    End Property

    Public Property TT_OTHERSETTINGS As String Implements IRepository.TT_OTHERSETTINGS
        Get
            Return _TT_OTHERSETTINGS
        End Get
        Set(Value As String)
            If String.Equals(_TT_OTHERSETTINGS, Value, StringComparison.Ordinal) Then Return
            _TT_OTHERSETTINGS = Value
            RaisePropertyChanged(NameOf(TT_OTHERSETTINGS))
        End Set
    End Property

    ''' <summary>
    ''' As with TT_OrderNotFound, the notified name is "TT_Out" in this exact casing, not the
    ''' all-capital form.
    ''' </summary>
    Public Property TT_Out As String Implements IRepository.TT_Out
        Get
            Return _TT_Out
        End Get
        Set(Value As String)
            If String.Equals(_TT_Out, Value, StringComparison.Ordinal) Then Return
            _TT_Out = Value
            ' NameOf takes its spelling from the declaration. References written in other casings
            ' still compile, but changing the declaration's casing would change the string every
            ' listener receives.
            RaisePropertyChanged(NameOf(TT_Out))
        End Set
    End Property

    Public Property TT_OVERBARTABLIMIT As String Implements IRepository.TT_OVERBARTABLIMIT
        Get
            Return _TT_OVERBARTABLIMIT
        End Get
        Set(Value As String)
            If String.Equals(_TT_OVERBARTABLIMIT, Value, StringComparison.Ordinal) Then Return
            _TT_OVERBARTABLIMIT = Value
            ' Example: a handler reacting to "TT_OVERBARTABLIMIT" that reassigns a different text
            ' here causes a second, nested event before the first RaisePropertyChanged call
            ' returns.
            RaisePropertyChanged(NameOf(TT_OVERBARTABLIMIT))
        End Set
    End Property

    Public Property TT_OVERRIDEDUPLICATETRANSACTION As String Implements IRepository.TT_OVERRIDEDUPLICATETRANSACTION
        Get
            Return _TT_OVERRIDEDUPLICATETRANSACTION
        End Get
        Set(Value As String)
            If String.Equals(_TT_OVERRIDEDUPLICATETRANSACTION, Value, StringComparison.Ordinal) Then Return
            _TT_OVERRIDEDUPLICATETRANSACTION = Value
            RaisePropertyChanged(NameOf(TT_OVERRIDEDUPLICATETRANSACTION))
        End Set
    End Property

    Public Property TT_PAGER As String Implements IRepository.TT_PAGER
        Get
            Return _TT_PAGER
        End Get
        Set(Value As String)
            If String.Equals(_TT_PAGER, Value, StringComparison.Ordinal) Then Return
            _TT_PAGER = Value
            RaisePropertyChanged(NameOf(TT_PAGER))
        End Set
    End Property

    Public Property TT_PAID As String Implements IRepository.TT_PAID
        Get
            Return _TT_PAID
        End Get
        Set(Value As String)
            If String.Equals(_TT_PAID, Value, StringComparison.Ordinal) Then Return
            _TT_PAID = Value
            RaisePropertyChanged(NameOf(TT_PAID))
        End Set
    End Property

    Public Property TT_PASSWORD As String Implements IRepository.TT_PASSWORD
        Get
            Return _TT_PASSWORD
        End Get
        Set(Value As String)
            ' The setter applies no masking, trimming or hashing. The exact text assigned is what
            ' the getter returns afterwards.
            If String.Equals(_TT_PASSWORD, Value, StringComparison.Ordinal) Then Return
            _TT_PASSWORD = Value
            RaisePropertyChanged(NameOf(TT_PASSWORD))
        End Set
    End Property

    Public Property TT_PAYATDELIVERY As String Implements IRepository.TT_PAYATDELIVERY
        Get
            Return _TT_PAYATDELIVERY
        End Get
        Set(Value As String)
            If String.Equals(_TT_PAYATDELIVERY, Value, StringComparison.Ordinal) Then Return
            _TT_PAYATDELIVERY = Value
            RaisePropertyChanged(NameOf(TT_PAYATDELIVERY))
        End Set
    End Property

    Public Property TT_PAYATPICKUP As String Implements IRepository.TT_PAYATPICKUP
        Get
            Return _TT_PAYATPICKUP
        End Get
        Set(Value As String)
            ' Assignments are not grouped. If a caller sets several texts and stops partway, the
            ' ones already assigned keep their new values and have already notified.
            If String.Equals(_TT_PAYATPICKUP, Value, StringComparison.Ordinal) Then Return
            _TT_PAYATPICKUP = Value
            RaisePropertyChanged(NameOf(TT_PAYATPICKUP))
        End Set
    End Property

    Public Property TT_PAYMENT As String Implements IRepository.TT_PAYMENT
        Get
            Return _TT_PAYMENT
        End Get
        Set(Value As String)
            If String.Equals(_TT_PAYMENT, Value, StringComparison.Ordinal) Then Return
            _TT_PAYMENT = Value
            RaisePropertyChanged(NameOf(TT_PAYMENT))
        End Set
    End Property

    Public Property TT_PAYMENTAMOUNT As String Implements IRepository.TT_PAYMENTAMOUNT
        Get
            Return _TT_PAYMENTAMOUNT
        End Get
        Set(Value As String)
            If String.Equals(_TT_PAYMENTAMOUNT, Value, StringComparison.Ordinal) Then Return
            _TT_PAYMENTAMOUNT = Value
            RaisePropertyChanged(NameOf(TT_PAYMENTAMOUNT))
        End Set
    End Property

    Public Property TT_PAYMENTMETHOD As String Implements IRepository.TT_PAYMENTMETHOD
        Get
            Return _TT_PAYMENTMETHOD
        End Get
        Set(Value As String)
            If String.Equals(_TT_PAYMENTMETHOD, Value, StringComparison.Ordinal) Then Return
            _TT_PAYMENTMETHOD = Value
            RaisePropertyChanged(NameOf(TT_PAYMENTMETHOD))
        End Set
    End Property

    Public Property TT_PAYOUT As String Implements IRepository.TT_PAYOUT
        Get
            Return _TT_PAYOUT
        End Get
        Set(Value As String)
            If String.Equals(_TT_PAYOUT, Value, StringComparison.Ordinal) Then Return
            _TT_PAYOUT = Value
            RaisePropertyChanged(NameOf(TT_PAYOUT))
        End Set
    End Property

    Public Property TT_PAYOUTNOTE As String Implements IRepository.TT_PAYOUTNOTE
        Get
            Return _TT_PAYOUTNOTE
        End Get
        Set(Value As String)
            If String.Equals(_TT_PAYOUTNOTE, Value, StringComparison.Ordinal) Then Return
            _TT_PAYOUTNOTE = Value
            RaisePropertyChanged(NameOf(TT_PAYOUTNOTE))
        End Set
    End Property

    Public Property TT_PCNAME As String Implements IRepository.TT_PCNAME
        Get
            Return _TT_PCNAME
        End Get
        Set(Value As String)
            If String.Equals(_TT_PCNAME, Value, StringComparison.Ordinal) Then Return
            _TT_PCNAME = Value
            RaisePropertyChanged(NameOf(TT_PCNAME))
        End Set
    End Property

    Public Property TT_PERCENT As String Implements IRepository.TT_PERCENT
        Get
            Return _TT_PERCENT
        End Get
        Set(Value As String)
            If String.Equals(_TT_PERCENT, Value, StringComparison.Ordinal) Then Return
            ' NameOf gives "TT_PERCENT", which is a prefix of both "TT_PERCENTAGE" and
            ' "TT_PERCENTAGEDISCOUNT". Each of the three notifies only under its own full name.
            _TT_PERCENT = Value
            RaisePropertyChanged(NameOf(TT_PERCENT))
        End Set
    End Property

    Public Property TT_PERCENTAGE As String Implements IRepository.TT_PERCENTAGE
        Get
            Return _TT_PERCENTAGE
        End Get
        Set(Value As String)
            If String.Equals(_TT_PERCENTAGE, Value, StringComparison.Ordinal) Then Return
            _TT_PERCENTAGE = Value
            RaisePropertyChanged(NameOf(TT_PERCENTAGE))
        End Set
    End Property

    Public Property TT_PERCENTAGEDISCOUNT As String Implements IRepository.TT_PERCENTAGEDISCOUNT
        Get
            Return _TT_PERCENTAGEDISCOUNT
        End Get
        Set(Value As String)
            If String.Equals(_TT_PERCENTAGEDISCOUNT, Value, StringComparison.Ordinal) Then Return
            _TT_PERCENTAGEDISCOUNT = Value
            RaisePropertyChanged(NameOf(TT_PERCENTAGEDISCOUNT))
        End Set
    End Property

    Public Property TT_PHONE As String Implements IRepository.TT_PHONE
        Get
            Return _TT_PHONE
        End Get
        Set(Value As String)
            If String.Equals(_TT_PHONE, Value, StringComparison.Ordinal) Then Return
            ' TT_PHONE, TT_PHONENUMBER, TT_PHONENUMBERBLOCKED and TT_PHONENUMBERERROR each own a
            ' field. Setting TT_PHONENUMBER neither clears nor refreshes the blocked or error
            ' texts.
            _TT_PHONE = Value
            RaisePropertyChanged(NameOf(TT_PHONE))
        End Set
    End Property

    Public Property TT_PHONENUMBER As String Implements IRepository.TT_PHONENUMBER
        Get
            Return _TT_PHONENUMBER
        End Get
        Set(Value As String)
            If String.Equals(_TT_PHONENUMBER, Value, StringComparison.Ordinal) Then Return
            _TT_PHONENUMBER = Value
            RaisePropertyChanged(NameOf(TT_PHONENUMBER))
        End Set
    End Property

    Public Property TT_PHONENUMBERBLOCKED As String Implements IRepository.TT_PHONENUMBERBLOCKED
        Get
            Return _TT_PHONENUMBERBLOCKED
        End Get
        Set(Value As String)
            If String.Equals(_TT_PHONENUMBERBLOCKED, Value, StringComparison.Ordinal) Then Return
            _TT_PHONENUMBERBLOCKED = Value
            RaisePropertyChanged(NameOf(TT_PHONENUMBERBLOCKED))
        End Set
    End Property

    Public Property TT_PHONENUMBERERROR As String Implements IRepository.TT_PHONENUMBERERROR
        Get
            Return _TT_PHONENUMBERERROR
        End Get
        Set(Value As String)
            If String.Equals(_TT_PHONENUMBERERROR, Value, StringComparison.Ordinal) Then Return
            _TT_PHONENUMBERERROR = Value
            RaisePropertyChanged(NameOf(TT_PHONENUMBERERROR))
        End Set
    End Property

    Public Property TT_PICKONLYONE As String Implements IRepository.TT_PICKONLYONE
        Get
            Return _TT_PICKONLYONE
        End Get
        Set(Value As String)
            ' The setter imposes no length or content limit. An empty string is stored and
            ' announced like any other text once it differs from the field.
            If String.Equals(_TT_PICKONLYONE, Value, StringComparison.Ordinal) Then Return
            _TT_PICKONLYONE = Value
            RaisePropertyChanged(NameOf(TT_PICKONLYONE))
        End Set
    End Property

    Public Property TT_PINLOGIN As String Implements IRepository.TT_PINLOGIN
        Get
            Return _TT_PINLOGIN
        End Get
        Set(Value As String)
            If String.Equals(_TT_PINLOGIN, Value, StringComparison.Ordinal) Then Return
            _TT_PINLOGIN = Value
            RaisePropertyChanged(NameOf(TT_PINLOGIN))
        End Set
    End Property

    Public Property TT_PLEASEREPLYTOCONFIRMYOURRESERVATION As String Implements IRepository.TT_PLEASEREPLYTOCONFIRMYOURRESERVATION
        Get
            Return _TT_PLEASEREPLYTOCONFIRMYOURRESERVATION
        End Get
        Set(Value As String)
            If String.Equals(_TT_PLEASEREPLYTOCONFIRMYOURRESERVATION, Value, StringComparison.Ordinal) Then Return
            _TT_PLEASEREPLYTOCONFIRMYOURRESERVATION = Value
            RaisePropertyChanged(NameOf(TT_PLEASEREPLYTOCONFIRMYOURRESERVATION))
        End Set
    End Property

    Public Property TT_PLEASEWAIT As String Implements IRepository.TT_PLEASEWAIT
        Get
            Return _TT_PLEASEWAIT
        End Get
        Set(Value As String)
            If String.Equals(_TT_PLEASEWAIT, Value, StringComparison.Ordinal) Then Return
            _TT_PLEASEWAIT = Value
            ' RaisePropertyChanged receives only the name, not the old or new text. A listener
            ' that needs the value reads TT_PLEASEWAIT back, and the store just above makes that
            ' read current.
            RaisePropertyChanged(NameOf(TT_PLEASEWAIT))
        End Set
    End Property

End Class
