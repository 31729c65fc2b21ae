' Continues the partial Repository class with text properties from TT_TOTALAMOUNT through
' TT_VOICEAUTH, each a String over its own private field and each implementing the IRepository
' member of the same name. A setter compares the incoming text with the stored one using an
' ordinal comparison, keeps it only when they differ, and then calls OnPropertyChanged with the
' DalneTra.PropertyChangedArgs member named after that property. Getters return the field and
' raise nothing. No property here reads another's field, so the properties can be assigned in any
' order.
Imports LormeTia
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Input
Imports SettingsHelpers

Partial Public Class Repository

#Region "Private Properties"

#End Region


#Region "Public Properties"
    ''' <summary>
    ''' Every property in this region follows the same three steps: compare, store, notify. Screens
    ''' bound to the property refresh only when the notification runs, so a setter that stores
    ''' without notifying leaves the screen showing the old text.
    ''' </summary>
    Public Property TT_TOTALAMOUNT As String Implements IRepository.TT_TOTALAMOUNT
        Get
            Return _TT_TOTALAMOUNT
        End Get
        Set
            ' The ordinal comparison is exact and case-sensitive and ignores culture. Assigning
            ' "Total" twice raises one change, while "Total" then "total" raises two. The static
            ' String.Equals accepts Nothing on either side: Nothing against Nothing counts as
            ' equal and returns early, but Nothing against "" does not, so clearing a text to ""
            ' still notifies.
            If String.Equals(_TT_TOTALAMOUNT, Value, StringComparison.Ordinal) Then Return
            ' The field is stored before the notification so handlers that read TT_TOTALAMOUNT
            ' during the event see the new text. Swapping these two lines would hand them the
            ' previous value.
            _TT_TOTALAMOUNT = Value
            ' The argument must name this same property. Raising the member for a different
            ' property refreshes the wrong bindings and leaves this one stale.
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TOTALAMOUNT)
        End Set
    End Property

    ''' <summary>
    ''' TT_TOTALINCLUDINGGRATUITY, TT_TOTALAMOUNT above and TT_TOTAL among the class's other
    ''' captions are separate fields. Assigning one refreshes the bindings on that one alone.
    ''' </summary>
    Public Property TT_TOTALINCLUDINGGRATUITY As String Implements IRepository.TT_TOTALINCLUDINGGRATUITY
        Get
            ' A read costs only a field access and never notifies, so a view may read the text as
            ' often as it needs.
            Return _TT_TOTALINCLUDINGGRATUITY
        End Get
        Set
            ' Same equality rule as TT_TOTALAMOUNT: a repeated identical text returns here without
            ' raising anything.
            If String.Equals(_TT_TOTALINCLUDINGGRATUITY, Value, StringComparison.Ordinal) Then Return
            _TT_TOTALINCLUDINGGRATUITY = Value
            ' The name sent here comes from a separate member rather than from NameOf, so nothing
            ' links it to the property during a rename. The property, its field and this member
            ' must be renamed together.
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TOTALINCLUDINGGRATUITY)
        End Set
    End Property

    Public Property TT_TOTALSALES As String Implements IRepository.TT_TOTALSALES
        Get
            Return _TT_TOTALSALES
        End Get
        Set
            ' This Set has no parameter list, so VB supplies the implicit value parameter, written
            ' here as Value. It carries the assigned text just as the explicit Set(value As
            ' String) form does.
            If String.Equals(_TT_TOTALSALES, Value, StringComparison.Ordinal) Then Return
            _TT_TOTALSALES = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TOTALSALES)
        End Set
    End Property

    ''' <summary>
    ''' TT_TOTALSALES and TT_TOTALSPENT differ only in their last word and are stored apart.
    ''' </summary>
    Public Property TT_TOTALSPENT As String Implements IRepository.TT_TOTALSPENT
        Get
            Return _TT_TOTALSPENT
        End Get
        Set
            If String.Equals(_TT_TOTALSPENT, Value, StringComparison.Ordinal) Then Return
            ' The assignment replaces the field outright and the setter keeps no copy of the
            ' previous text, so a handler cannot read the old value back from the property.
            _TT_TOTALSPENT = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TOTALSPENT)
        End Set
    End Property

    ''' <summary>
    ''' TT_TRACKDATA is stored as a String and returned as it is. The setter does not parse it.
    ''' </summary>
    Public Property TT_TRACKDATA As String Implements IRepository.TT_TRACKDATA
        Get
            Return _TT_TRACKDATA
        End Get
        Set
            ' The early return runs before any state changes, so an unchanged value leaves both
            ' the field and the bindings untouched.
            If String.Equals(_TT_TRACKDATA, Value, StringComparison.Ordinal) Then Return
            _TT_TRACKDATA = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRACKDATA)
        End Set
    End Property

    ''' <summary>
    ''' TT_TRANSACTION is the start of many names below, such as TT_TRANSACTIONS and
    ''' TT_TRANSACTIONTYPE. Each of them has its own field, and none is updated when this one
    ''' changes.
    ''' </summary>
    Public Property TT_TRANSACTION As String Implements IRepository.TT_TRANSACTION
        Get
            Return _TT_TRANSACTION
        End Get
        Set
            If String.Equals(_TT_TRANSACTION, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTION = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTION)
        End Set
    End Property

    Public Property TT_TRANSACTION_ERROR As String Implements IRepository.TT_TRANSACTION_ERROR
        Get
            Return _TT_TRANSACTION_ERROR
        End Get
        Set
            ' Nothing and "" are treated as different values here, so switching between them
            ' raises a change even though both display as blank.
            If String.Equals(_TT_TRANSACTION_ERROR, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTION_ERROR = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTION_ERROR)
        End Set
    End Property

    ''' <summary>
    ''' TT_TRANSACTION_SUCCESSFUL and TT_TRANSACTIONSUCCESSFUL further down differ only by the
    ''' underscore, yet they are two captions with two fields and two notification members. A
    ''' binding spelled the other way shows the other text.
    ''' </summary>
    Public Property TT_TRANSACTION_SUCCESSFUL As String Implements IRepository.TT_TRANSACTION_SUCCESSFUL
        Get
            Return _TT_TRANSACTION_SUCCESSFUL
        End Get
        Set
            If String.Equals(_TT_TRANSACTION_SUCCESSFUL, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTION_SUCCESSFUL = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTION_SUCCESSFUL)
        End Set
    End Property

    ''' <summary>
    ''' TT_TRANSACTIONAMOUNT is unrelated to TT_TOTALAMOUNT above, and the setter reads no number
    ''' from either text.
    ''' </summary>
    Public Property TT_TRANSACTIONAMOUNT As String Implements IRepository.TT_TRANSACTIONAMOUNT
        Get
            Return _TT_TRANSACTIONAMOUNT
        End Get
        Set
            If String.Equals(_TT_TRANSACTIONAMOUNT, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONAMOUNT = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONAMOUNT)
        End Set
    End Property

    ''' <summary>
    ''' TT_TRANSACTIONBUTTONS and TT_TRANSACTIONBUTTONSBACKGROUND are independent. Updating one
    ''' leaves the other and its bindings as they were.
    ''' </summary>
    Public Property TT_TRANSACTIONBUTTONS As String Implements IRepository.TT_TRANSACTIONBUTTONS
        Get
            Return _TT_TRANSACTIONBUTTONS
        End Get
        Set
            If String.Equals(_TT_TRANSACTIONBUTTONS, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONBUTTONS = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONBUTTONS)
        End Set
    End Property

    Public Property TT_TRANSACTIONBUTTONSBACKGROUND As String Implements IRepository.TT_TRANSACTIONBUTTONSBACKGROUND
        Get
            Return _TT_TRANSACTIONBUTTONSBACKGROUND
        End Get
        Set
            ' This is still a plain text value. The setter stores whatever string it is given and
            ' performs no parsing or validation.
            If String.Equals(_TT_TRANSACTIONBUTTONSBACKGROUND, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONBUTTONSBACKGROUND = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONBUTTONSBACKGROUND)
        End Set
    End Property

    Public Property TT_TRANSACTIONCOMPLETE As String Implements IRepository.TT_TRANSACTIONCOMPLETE
        Get
            Return _TT_TRANSACTIONCOMPLETE
        End Get
        Set
            If String.Equals(_TT_TRANSACTIONCOMPLETE, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONCOMPLETE = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONCOMPLETE)
        End Set
    End Property

    ''' <summary>
    ''' TT_TRANSACTIONDETAILS, TT_TRANSACTIONHISTORY, TT_TRANSACTIONLOG and TT_TRANSACTIONRESULTS
    ''' are four separate captions, and each is notified only under its own member.
    ''' </summary>
    Public Property TT_TRANSACTIONDETAILS As String Implements IRepository.TT_TRANSACTIONDETAILS
        Get
            Return _TT_TRANSACTIONDETAILS
        End Get
        Set
            ' Whether a notification fires depends only on this caption's own previous text.
            ' Assigning the text it already holds raises nothing, whatever other captions changed
            ' before it.
            If String.Equals(_TT_TRANSACTIONDETAILS, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONDETAILS = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONDETAILS)
        End Set
    End Property

    Public Property TT_TRANSACTIONHISTORY As String Implements IRepository.TT_TRANSACTIONHISTORY
        Get
            Return _TT_TRANSACTIONHISTORY
        End Get
        Set
            If String.Equals(_TT_TRANSACTIONHISTORY, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONHISTORY = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONHISTORY)
        End Set
    End Property

    Public Property TT_TransactionId As String Implements IRepository.TT_TransactionId
        Get
            Return _TT_TransactionId
        End Get
        Set
            ' The property name is mixed case, unlike most of its neighbours. The argument passed
            ' below uses the same casing, and the two must stay identical for bindings on
            ' TT_TransactionId to refresh.
            If String.Equals(_TT_TransactionId, Value, StringComparison.Ordinal) Then Return
            _TT_TransactionId = Value
            ' This passes the TT_TransactionId member, matching this property's exact name.
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TransactionId)
        End Set
    End Property

    ''' <summary>
    ''' TT_TRANSACTIONINPROGRESS and TT_TRANSACTIONCOMPLETE are independent texts, so setting one
    ''' does not clear or change the other.
    ''' </summary>
    Public Property TT_TRANSACTIONINPROGRESS As String Implements IRepository.TT_TRANSACTIONINPROGRESS
        Get
            Return _TT_TRANSACTIONINPROGRESS
        End Get
        Set
            If String.Equals(_TT_TRANSACTIONINPROGRESS, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONINPROGRESS = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONINPROGRESS)
        End Set
    End Property

    Public Property TT_TRANSACTIONLOG As String Implements IRepository.TT_TRANSACTIONLOG
        Get
            Return _TT_TRANSACTIONLOG
        End Get
        Set
            If String.Equals(_TT_TRANSACTIONLOG, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONLOG = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONLOG)
        End Set
    End Property

    ''' <summary>
    ''' TT_TRANSACTIONLOGTHISPOSONLY extends the name TT_TRANSACTIONLOG but shares nothing with it,
    ''' so the shorter caption keeps its own text when this one changes.
    ''' </summary>
    Public Property TT_TRANSACTIONLOGTHISPOSONLY As String Implements IRepository.TT_TRANSACTIONLOGTHISPOSONLY
        Get
            Return _TT_TRANSACTIONLOGTHISPOSONLY
        End Get
        Set
            ' A case-only change in the text still counts as a change under the ordinal rule and
            ' refreshes bound screens.
            If String.Equals(_TT_TRANSACTIONLOGTHISPOSONLY, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONLOGTHISPOSONLY = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONLOGTHISPOSONLY)
        End Set
    End Property

    Public Property TT_TRANSACTIONRESULTS As String Implements IRepository.TT_TRANSACTIONRESULTS
        Get
            Return _TT_TRANSACTIONRESULTS
        End Get
        Set
            If String.Equals(_TT_TRANSACTIONRESULTS, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONRESULTS = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONRESULTS)
        End Set
    End Property

    Public Property TT_TRANSACTIONS As String Implements IRepository.TT_TRANSACTIONS
        Get
            Return _TT_TRANSACTIONS
        End Get
        Set
            If String.Equals(_TT_TRANSACTIONS, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONS = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONS)
        End Set
    End Property

    ''' <summary>
    ''' This name mixes underscores with run-together words. The notification member below repeats
    ''' the same spelling, which must be kept letter for letter.
    ''' </summary>
    Public Property TT_TRANSACTIONS_PROCESSED_USING As String Implements IRepository.TT_TRANSACTIONS_PROCESSED_USING
        Get
            Return _TT_TRANSACTIONS_PROCESSED_USING
        End Get
        Set
            If String.Equals(_TT_TRANSACTIONS_PROCESSED_USING, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONS_PROCESSED_USING = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONS_PROCESSED_USING)
        End Set
    End Property

    Public Property TT_TRANSACTIONSAVED As String Implements IRepository.TT_TRANSACTIONSAVED
        Get
            Return _TT_TRANSACTIONSAVED
        End Get
        Set
            If String.Equals(_TT_TRANSACTIONSAVED, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONSAVED = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONSAVED)
        End Set
    End Property

    Public Property TT_TRANSACTIONSCOUNT As String Implements IRepository.TT_TRANSACTIONSCOUNT
        Get
            Return _TT_TRANSACTIONSCOUNT
        End Get
        Set
            ' The value is held as text, not a number. A count such as "12" compared with "012"
            ' differs ordinally and raises a change.
            If String.Equals(_TT_TRANSACTIONSCOUNT, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONSCOUNT = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONSCOUNT)
        End Set
    End Property

    ''' <summary>
    ''' This is the counterpart of TT_TRANSACTION_SUCCESSFUL above. Assigning this one leaves the
    ''' underscored caption and its bindings unchanged.
    ''' </summary>
    Public Property TT_TRANSACTIONSUCCESSFUL As String Implements IRepository.TT_TRANSACTIONSUCCESSFUL
        Get
            Return _TT_TRANSACTIONSUCCESSFUL
        End Get
        Set
            If String.Equals(_TT_TRANSACTIONSUCCESSFUL, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONSUCCESSFUL = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONSUCCESSFUL)
        End Set
    End Property

    ''' <summary>
    ''' TT_TRANSACTIONTYPE and TT_TYPE further down are separate captions, and a change to either
    ''' refreshes only its own bindings.
    ''' </summary>
    Public Property TT_TRANSACTIONTYPE As String Implements IRepository.TT_TRANSACTIONTYPE
        Get
            Return _TT_TRANSACTIONTYPE
        End Get
        Set
            If String.Equals(_TT_TRANSACTIONTYPE, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSACTIONTYPE = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSACTIONTYPE)
        End Set
    End Property

    ''' <summary>
    ''' TT_TRANSFER, TT_TRANSFERDRIVER and TT_TRANSFERSERVER share only a prefix, and each has its
    ''' own field and notification member.
    ''' </summary>
    Public Property TT_TRANSFER As String Implements IRepository.TT_TRANSFER
        Get
            Return _TT_TRANSFER
        End Get
        Set
            If String.Equals(_TT_TRANSFER, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSFER = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSFER)
        End Set
    End Property

    Public Property TT_TRANSFERDRIVER As String Implements IRepository.TT_TRANSFERDRIVER
        Get
            Return _TT_TRANSFERDRIVER
        End Get
        Set
            If String.Equals(_TT_TRANSFERDRIVER, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSFERDRIVER = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSFERDRIVER)
        End Set
    End Property

    Public Property TT_TRANSFERSERVER As String Implements IRepository.TT_TRANSFERSERVER
        Get
            Return _TT_TRANSFERSERVER
        End Get
        Set
            If String.Equals(_TT_TRANSFERSERVER, Value, StringComparison.Ordinal) Then Return
            _TT_TRANSFERSERVER = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRANSFERSERVER)
        End Set
    End Property

    Public Property TT_TRYAGAIN As String Implements IRepository.TT_TRYAGAIN
        Get
            Return _TT_TRYAGAIN
        End Get
        Set
            ' Because the comparison returns early, reassigning the same text in a loop costs only
            ' the comparison and triggers no screen updates.
            If String.Equals(_TT_TRYAGAIN, Value, StringComparison.Ordinal) Then Return
            _TT_TRYAGAIN = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TRYAGAIN)
        End Set
    End Property

    ''' <summary>
    ''' The four captions that follow pair an on text and an off text for automatic startup and for
    ''' practice mode, and all four are stored independently. Setting an on text does not touch the
    ''' matching off text.
    ''' </summary>
    Public Property TT_TURNOFFAUTOMATICSTARTUP As String Implements IRepository.TT_TURNOFFAUTOMATICSTARTUP
        Get
            Return _TT_TURNOFFAUTOMATICSTARTUP
        End Get
        Set
            If String.Equals(_TT_TURNOFFAUTOMATICSTARTUP, Value, StringComparison.Ordinal) Then Return
            _TT_TURNOFFAUTOMATICSTARTUP = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TURNOFFAUTOMATICSTARTUP)
        End Set
    End Property

    Public Property TT_TURNOFFPRACTICEMODE As String Implements IRepository.TT_TURNOFFPRACTICEMODE
        Get
            Return _TT_TURNOFFPRACTICEMODE
        End Get
        Set
            If String.Equals(_TT_TURNOFFPRACTICEMODE, Value, StringComparison.Ordinal) Then Return
            _TT_TURNOFFPRACTICEMODE = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TURNOFFPRACTICEMODE)
        End Set
    End Property

    Public Property TT_TURNONAUTOMATICSTARTUP As String Implements IRepository.TT_TURNONAUTOMATICSTARTUP
        Get
            Return _TT_TURNONAUTOMATICSTARTUP
        End Get
        Set
            If String.Equals(_TT_TURNONAUTOMATICSTARTUP, Value, StringComparison.Ordinal) Then Return
            _TT_TURNONAUTOMATICSTARTUP = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TURNONAUTOMATICSTARTUP)
        End Set
    End Property

    Public Property TT_TURNONPRACTICEMODE As String Implements IRepository.TT_TURNONPRACTICEMODE
        Get
            Return _TT_TURNONPRACTICEMODE
        End Get
        Set
            If String.Equals(_TT_TURNONPRACTICEMODE, Value, StringComparison.Ordinal) Then Return
            ' The notify step is last, so an exception thrown by a handler leaves the new text
            ' already stored.
            _TT_TURNONPRACTICEMODE = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TURNONPRACTICEMODE)
        End Set
    End Property

    Public Property TT_TYPE As String Implements IRepository.TT_TYPE
        Get
            Return _TT_TYPE
        End Get
        Set
            If String.Equals(_TT_TYPE, Value, StringComparison.Ordinal) Then Return
            _TT_TYPE = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_TYPE)
        End Set
    End Property

    Public Property TT_UNBLOCK As String Implements IRepository.TT_UNBLOCK
        Get
            Return _TT_UNBLOCK
        End Get
        Set
            ' A handler might assign a different text to this property while it handles the
            ' notification. The nested call then stores and notifies again before this call
            ' returns, and nothing runs after the notify step, so the handler's text is what stays
            ' stored.
            If String.Equals(_TT_UNBLOCK, Value, StringComparison.Ordinal) Then Return
            _TT_UNBLOCK = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UNBLOCK)
        End Set
    End Property

    ''' <summary>
    ''' The undo captions from TT_UNDOCHANGES to TT_UNDOSPLIT are six independent texts, and none of
    ''' them notifies for another.
    ''' </summary>
    Public Property TT_UNDOCHANGES As String Implements IRepository.TT_UNDOCHANGES
        Get
            Return _TT_UNDOCHANGES
        End Get
        Set
            If String.Equals(_TT_UNDOCHANGES, Value, StringComparison.Ordinal) Then Return
            _TT_UNDOCHANGES = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UNDOCHANGES)
        End Set
    End Property

    Public Property TT_UNDOCHECKIN As String Implements IRepository.TT_UNDOCHECKIN
        Get
            Return _TT_UNDOCHECKIN
        End Get
        Set
            ' As with the other setters, the store comes before the notify so the getter and the
            ' event agree on the current value.
            If String.Equals(_TT_UNDOCHECKIN, Value, StringComparison.Ordinal) Then Return
            _TT_UNDOCHECKIN = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UNDOCHECKIN)
        End Set
    End Property

    Public Property TT_UNDOCOMPITEM As String Implements IRepository.TT_UNDOCOMPITEM
        Get
            Return _TT_UNDOCOMPITEM
        End Get
        Set
            If String.Equals(_TT_UNDOCOMPITEM, Value, StringComparison.Ordinal) Then Return
            _TT_UNDOCOMPITEM = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UNDOCOMPITEM)
        End Set
    End Property

    Public Property TT_UNDOREFUND As String Implements IRepository.TT_UNDOREFUND
        Get
            Return _TT_UNDOREFUND
        End Get
        Set
            If String.Equals(_TT_UNDOREFUND, Value, StringComparison.Ordinal) Then Return
            _TT_UNDOREFUND = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UNDOREFUND)
        End Set
    End Property

    Public Property TT_UNDOREMOVEITEM As String Implements IRepository.TT_UNDOREMOVEITEM
        Get
            Return _TT_UNDOREMOVEITEM
        End Get
        Set
            If String.Equals(_TT_UNDOREMOVEITEM, Value, StringComparison.Ordinal) Then Return
            _TT_UNDOREMOVEITEM = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UNDOREMOVEITEM)
        End Set
    End Property

    Public Property TT_UNDOSPLIT As String Implements IRepository.TT_UNDOSPLIT
        Get
            Return _TT_UNDOSPLIT
        End Get
        Set
            If String.Equals(_TT_UNDOSPLIT, Value, StringComparison.Ordinal) Then Return
            _TT_UNDOSPLIT = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UNDOSPLIT)
        End Set
    End Property

    ''' <summary>
    ''' TT_UNREAD is kept as text. A value such as "3" is compared as characters, so a later "03"
    ''' counts as new.
    ''' </summary>
    Public Property TT_UNREAD As String Implements IRepository.TT_UNREAD
        Get
            Return _TT_UNREAD
        End Get
        Set
            If String.Equals(_TT_UNREAD, Value, StringComparison.Ordinal) Then Return
            _TT_UNREAD = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UNREAD)
        End Set
    End Property

    ''' <summary>
    ''' TT_UPDATE shares only a prefix with TT_UPDATEORDER, TT_UPDATERESERVATION, TT_UPDATEROOM,
    ''' TT_UPDATESTATUS and TT_UPDATEWEBSITE, and changing it refreshes none of their bindings.
    ''' </summary>
    Public Property TT_UPDATE As String Implements IRepository.TT_UPDATE
        Get
            Return _TT_UPDATE
        End Get
        Set
            If String.Equals(_TT_UPDATE, Value, StringComparison.Ordinal) Then Return
            ' Only an actual difference in the string raises a change. Re-applying a full set of
            ' texts where most are unchanged notifies only for the ones that differ.
            _TT_UPDATE = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UPDATE)
        End Set
    End Property

    Public Property TT_UPDATEORDER As String Implements IRepository.TT_UPDATEORDER
        Get
            Return _TT_UPDATEORDER
        End Get
        Set
            If String.Equals(_TT_UPDATEORDER, Value, StringComparison.Ordinal) Then Return
            _TT_UPDATEORDER = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UPDATEORDER)
        End Set
    End Property

    Public Property TT_UPDATERESERVATION As String Implements IRepository.TT_UPDATERESERVATION
        Get
            Return _TT_UPDATERESERVATION
        End Get
        Set
            ' Assigning Nothing to a caption that already holds text is a difference. The field
            ' becomes Nothing, bindings are told, and reading the property afterwards yields
            ' Nothing.
            If String.Equals(_TT_UPDATERESERVATION, Value, StringComparison.Ordinal) Then Return
            _TT_UPDATERESERVATION = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UPDATERESERVATION)
        End Set
    End Property

    Public Property TT_UPDATEROOM As String Implements IRepository.TT_UPDATEROOM
        Get
            Return _TT_UPDATEROOM
        End Get
        Set
            If String.Equals(_TT_UPDATEROOM, Value, StringComparison.Ordinal) Then Return
            _TT_UPDATEROOM = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UPDATEROOM)
        End Set
    End Property

    ''' <summary>
    ''' TT_UPDATESTATUS is separate from TT_STATUS, TT_TABLESTATUS and TT_TAXSTATUS among the
    ''' class's other captions.
    ''' </summary>
    Public Property TT_UPDATESTATUS As String Implements IRepository.TT_UPDATESTATUS
        Get
            Return _TT_UPDATESTATUS
        End Get
        Set
            If String.Equals(_TT_UPDATESTATUS, Value, StringComparison.Ordinal) Then Return
            _TT_UPDATESTATUS = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UPDATESTATUS)
        End Set
    End Property

    Public Property TT_UPDATEWEBSITE As String Implements IRepository.TT_UPDATEWEBSITE
        Get
            Return _TT_UPDATEWEBSITE
        End Get
        Set
            ' A text that differs only by a trailing line break, such as "Update" followed by a
            ' newline, compares unequal to "Update" and is stored with the break kept.
            If String.Equals(_TT_UPDATEWEBSITE, Value, StringComparison.Ordinal) Then Return
            _TT_UPDATEWEBSITE = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UPDATEWEBSITE)
        End Set
    End Property

    ''' <summary>
    ''' TT_UPTO is distinct from TT_TO among the other captions, and a binding on one is not
    ''' refreshed by the other.
    ''' </summary>
    Public Property TT_UPTO As String Implements IRepository.TT_UPTO
        Get
            Return _TT_UPTO
        End Get
        Set
            If String.Equals(_TT_UPTO, Value, StringComparison.Ordinal) Then Return
            _TT_UPTO = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UPTO)
        End Set
    End Property

    ''' <summary>
    ''' TT_USEALTERNATEADDRESS and TT_USEPRIMARYADDRESS are two texts, not one choice. Assigning
    ''' either leaves the other stored and unannounced.
    ''' </summary>
    Public Property TT_USEALTERNATEADDRESS As String Implements IRepository.TT_USEALTERNATEADDRESS
        Get
            Return _TT_USEALTERNATEADDRESS
        End Get
        Set
            If String.Equals(_TT_USEALTERNATEADDRESS, Value, StringComparison.Ordinal) Then Return
            _TT_USEALTERNATEADDRESS = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_USEALTERNATEADDRESS)
        End Set
    End Property

    Public Property TT_USEPRIMARYADDRESS As String Implements IRepository.TT_USEPRIMARYADDRESS
        Get
            Return _TT_USEPRIMARYADDRESS
        End Get
        Set
            If String.Equals(_TT_USEPRIMARYADDRESS, Value, StringComparison.Ordinal) Then Return
            _TT_USEPRIMARYADDRESS = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_USEPRIMARYADDRESS)
        End Set
    End Property

    ''' <summary>
    ''' VB ignores case in identifiers, so a member named TT_USERID could not be added beside
    ''' TT_UserId below. TT_USER, TT_UserId and TT_USERNAME are three distinct names.
    ''' </summary>
    Public Property TT_USER As String Implements IRepository.TT_USER
        Get
            Return _TT_USER
        End Get
        Set
            If String.Equals(_TT_USER, Value, StringComparison.Ordinal) Then Return
            _TT_USER = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_USER)
        End Set
    End Property

    Public Property TT_UserId As String Implements IRepository.TT_UserId
        Get
            Return _TT_UserId
        End Get
        Set
            ' Mixed-case name like TT_TransactionId. Keep the property name and the argument below
            ' in exact agreement.
            If String.Equals(_TT_UserId, Value, StringComparison.Ordinal) Then Return
            _TT_UserId = Value
            ' This passes the TT_UserId member, matching this property's exact casing.
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_UserId)
        End Set
    End Property

    Public Property TT_USERNAME As String Implements IRepository.TT_USERNAME
        Get
            Return _TT_USERNAME
        End Get
        Set
            If String.Equals(_TT_USERNAME, Value, StringComparison.Ordinal) Then Return
            _TT_USERNAME = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_USERNAME)
        End Set
    End Property

    ''' <summary>
    ''' TT_VERIFYANDSAVECARDINFO is text only. Its setter stores and announces the text and does
    ''' nothing else.
    ''' </summary>
    Public Property TT_VERIFYANDSAVECARDINFO As String Implements IRepository.TT_VERIFYANDSAVECARDINFO
        Get
            Return _TT_VERIFYANDSAVECARDINFO
        End Get
        Set
            If String.Equals(_TT_VERIFYANDSAVECARDINFO, Value, StringComparison.Ordinal) Then Return
            _TT_VERIFYANDSAVECARDINFO = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_VERIFYANDSAVECARDINFO)
        End Set
    End Property

    Public Property TT_VERIFYTHATTHEDATASERVICEISONLINEANDTRYAGAIN As String Implements IRepository.TT_VERIFYTHATTHEDATASERVICEISONLINEANDTRYAGAIN
        Get
            Return _TT_VERIFYTHATTHEDATASERVICEISONLINEANDTRYAGAIN
        End Get
        Set
            ' Long texts are compared character by character, so the cost of the check grows with
            ' the text's length. It still avoids redrawing bound screens when the text is
            ' unchanged.
            If String.Equals(_TT_VERIFYTHATTHEDATASERVICEISONLINEANDTRYAGAIN, Value, StringComparison.Ordinal) Then Return
            _TT_VERIFYTHATTHEDATASERVICEISONLINEANDTRYAGAIN = Value
            ' The notification carries only the property's identity, not the value. Handlers must
            ' read TT_VERIFYTHATTHEDATASERVICEISONLINEANDTRYAGAIN to get the text.
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_VERIFYTHATTHEDATASERVICEISONLINEANDTRYAGAIN)
        End Set
    End Property

    ''' <summary>
    ''' TT_VERYCOLD and TT_VERYHOT are independent, so giving one a new text does not change or
    ''' notify the other.
    ''' </summary>
    Public Property TT_VERYCOLD As String Implements IRepository.TT_VERYCOLD
        Get
            Return _TT_VERYCOLD
        End Get
        Set
            If String.Equals(_TT_VERYCOLD, Value, StringComparison.Ordinal) Then Return
            _TT_VERYCOLD = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_VERYCOLD)
        End Set
    End Property

    Public Property TT_VERYHOT As String Implements IRepository.TT_VERYHOT
        Get
            Return _TT_VERYHOT
        End Get
        Set
            If String.Equals(_TT_VERYHOT, Value, StringComparison.Ordinal) Then Return
            _TT_VERYHOT = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_VERYHOT)
        End Set
    End Property

    ''' <summary>
    ''' TT_VIEWORDER and TT_VIEWORDERS differ only by the trailing S, and each has its own field and
    ''' notification member.
    ''' </summary>
    Public Property TT_VIEWORDER As String Implements IRepository.TT_VIEWORDER
        Get
            Return _TT_VIEWORDER
        End Get
        Set
            If String.Equals(_TT_VIEWORDER, Value, StringComparison.Ordinal) Then Return
            _TT_VIEWORDER = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_VIEWORDER)
        End Set
    End Property

    Public Property TT_VIEWORDERS As String Implements IRepository.TT_VIEWORDERS
        Get
            Return _TT_VIEWORDERS
        End Get
        Set
            If String.Equals(_TT_VIEWORDERS, Value, StringComparison.Ordinal) Then Return
            _TT_VIEWORDERS = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_VIEWORDERS)
        End Set
    End Property

    Public Property TT_VOICEAUTH As String Implements IRepository.TT_VOICEAUTH
        Get
            Return _TT_VOICEAUTH
        End Get
        Set
            ' When adding a property to this set, copy the full pattern: a private field, a getter
            ' returning it, and a setter with the ordinal early return, the store, then a
            ' notification that names the new property.
            If String.Equals(_TT_VOICEAUTH, Value, StringComparison.Ordinal) Then Return
            _TT_VOICEAUTH = Value
            OnPropertyChanged(DalneTra.PropertyChangedArgs.TT_VOICEAUTH)
        End Set
    End Property
#End Region

End Class
