' Keeps the translated screen texts as string properties of the shared Repository, each backed by
' a private field of the same name with a leading underscore. Every setter compares the new text
' with the stored one by ordinal comparison, stores it only when they differ, and then passes the
' matching PropertyChangedArgs member to OnPropertyChanged so bound screens can refresh. The
' getters only return the stored field. The properties share no state and need no order of
' assignment: each one is set, stored and announced on its own.
Imports LormeTia
Imports Microsoft.VisualBasic
Imports DalneTra

Partial Public Class Repository
    Implements ComponentModel.INotifyPropertyChanged
    Implements IRepository

    ''' <summary>
    ''' Every text property here follows the same three steps: compare, store, notify. A text added
    ''' by copying one of these blocks must change all four names together: field, property,
    ''' interface member and PropertyChangedArgs member. Otherwise the setter will store or announce
    ''' a different text than its own.
    ''' </summary>
    Public Property TT_AUTOMATICGRATUITYSETTINGS As String Implements IRepository.TT_AUTOMATICGRATUITYSETTINGS
        Set(value As String)
            ' String.Equals with StringComparison.Ordinal compares the exact characters, with no
            ' culture or case folding. Setting "Cancel" over "Cancel" exits here with no event,
            ' but "cancel" over "Cancel" counts as a change and notifies. Nothing set over Nothing
            ' also exits. "" set over Nothing does not, because the two are unequal under this
            ' comparison.
            If String.Equals(_TT_AUTOMATICGRATUITYSETTINGS, value, StringComparison.Ordinal) Then Exit Property
            ' The field is written before the notification is raised, so a screen that reads the
            ' getter inside its handler sees the new text, not the old one.
            _TT_AUTOMATICGRATUITYSETTINGS = value
            ' If OnPropertyChanged throws, the exception reaches whoever called the setter, but
            ' the new text is already stored. A second attempt with the same value then exits at
            ' the equality check and raises nothing.
            OnPropertyChanged(PropertyChangedArgs.TT_AUTOMATICGRATUITYSETTINGS)
        End Set
        Get
            ' Returns whatever was last stored, including Nothing or an empty string. No fallback
            ' text is supplied here.
            Return _TT_AUTOMATICGRATUITYSETTINGS
        End Get
    End Property
    ''' <summary>
    ''' The Implements clause ties this property to the IRepository member, so code that holds only
    ''' an IRepository reference runs this same setter, with the same equality check and the same
    ''' single notification.
    ''' </summary>
    Public Property TT_AUTOMATICSTARTUPDESCRIPTION As String Implements IRepository.TT_AUTOMATICSTARTUPDESCRIPTION
        Set(value As String)
            ' The check runs before the store, so a handler that writes the value it just read
            ' back into this property ends the chain at once instead of raising the event again.
            If String.Equals(_TT_AUTOMATICSTARTUPDESCRIPTION, value, StringComparison.Ordinal) Then Exit Property
            ' Strings are immutable in .NET, so keeping the reference here cannot be undone by the
            ' caller later. The text only changes through another call to this setter.
            _TT_AUTOMATICSTARTUPDESCRIPTION = value
            ' A property-changed notification is passed here only when the stored text really
            ' changed. A screen bound to this text therefore sees one notification per real
            ' change, not one per assignment.
            OnPropertyChanged(PropertyChangedArgs.TT_AUTOMATICSTARTUPDESCRIPTION)
        End Set
        Get
            ' Reading the text never notifies and never changes state, so bindings may read it as
            ' often as they like.
            Return _TT_AUTOMATICSTARTUPDESCRIPTION
        End Get
    End Property
    ''' <summary>
    ''' TT_AUTOMATICSTARTUPDISABLED and TT_AUTOMATICSTARTUPENABLED are two separate texts. Assigning
    ''' one does not touch or announce the other, so a screen that switches between them must read
    ''' whichever one it needs.
    ''' </summary>
    Public Property TT_AUTOMATICSTARTUPDISABLED As String Implements IRepository.TT_AUTOMATICSTARTUPDISABLED
        Set(value As String)
            ' Trailing spaces count in an ordinal comparison. Setting "Disabled " over "Disabled"
            ' stores the longer string and notifies, even though the two may look alike on screen.
            If String.Equals(_TT_AUTOMATICSTARTUPDISABLED, value, StringComparison.Ordinal) Then Exit Property
            _TT_AUTOMATICSTARTUPDISABLED = value
            OnPropertyChanged(PropertyChangedArgs.TT_AUTOMATICSTARTUPDISABLED)
        End Set
        Get
            Return _TT_AUTOMATICSTARTUPDISABLED
        End Get
    End Property
    Public Property TT_AUTOMATICSTARTUPENABLED As String Implements IRepository.TT_AUTOMATICSTARTUPENABLED
        Set(value As String)
            ' A freshly built string with the same characters as the stored one compares equal
            ' here. Assigning a new copy of the same translation, for example after a reload,
            ' exits without any event.
            If String.Equals(_TT_AUTOMATICSTARTUPENABLED, value, StringComparison.Ordinal) Then Exit Property
            _TT_AUTOMATICSTARTUPENABLED = value
            OnPropertyChanged(PropertyChangedArgs.TT_AUTOMATICSTARTUPENABLED)
        End Set
        Get
            Return _TT_AUTOMATICSTARTUPENABLED
        End Get
    End Property
    ''' <summary>
    ''' TT_AVAILABLE, TT_AVAILABLEBALANCE and TT_AVAILABLEBONUS share a prefix but nothing else.
    ''' Each has its own field, its own check and its own PropertyChangedArgs member.
    ''' </summary>
    Public Property TT_AVAILABLE As String Implements IRepository.TT_AVAILABLE

        Set(value As String)
            ' The ordinal comparison does not depend on the current culture. Changing the UI
            ' culture at run time therefore never changes whether a given assignment here counts
            ' as a change.
            If String.Equals(_TT_AVAILABLE, value, StringComparison.Ordinal) Then Exit Property
            ' The value is stored exactly as given, with no trimming, casing or normalising.
            ' Whatever a binding reads back is the very string that was assigned.
            _TT_AVAILABLE = value
            OnPropertyChanged(PropertyChangedArgs.TT_AVAILABLE)
        End Set
        Get
            Return _TT_AVAILABLE
        End Get
    End Property
    Public Property TT_AVAILABLEBALANCE As String Implements IRepository.TT_AVAILABLEBALANCE

        Set(value As String)
            ' Setting Nothing over a stored text compares unequal, so Nothing is stored and the
            ' change is announced. A bound screen then reads Nothing from the getter.
            If String.Equals(_TT_AVAILABLEBALANCE, value, StringComparison.Ordinal) Then Exit Property
            _TT_AVAILABLEBALANCE = value
            OnPropertyChanged(PropertyChangedArgs.TT_AVAILABLEBALANCE)
        End Set
        Get
            Return _TT_AVAILABLEBALANCE
        End Get
    End Property
    Public Property TT_AVAILABLEBONUS As String Implements IRepository.TT_AVAILABLEBONUS

        Set(value As String)
            ' Unicode forms are not made equal here. "é" as one code unit and "e" followed by a
            ' combining accent differ under ordinal comparison, so assigning the other form
            ' notifies even though both render alike.
            If String.Equals(_TT_AVAILABLEBONUS, value, StringComparison.Ordinal) Then Exit Property
            _TT_AVAILABLEBONUS = value
            OnPropertyChanged(PropertyChangedArgs.TT_AVAILABLEBONUS)
        End Set
        Get
            Return _TT_AVAILABLEBONUS
        End Get
    End Property
    Public Property TT_AVERAGE As String Implements IRepository.TT_AVERAGE

        Set(value As String)
            ' When the values are equal, Exit Property skips both the store and the notification.
            ' An unchanged assignment leaves no trace at all.
            If String.Equals(_TT_AVERAGE, value, StringComparison.Ordinal) Then Exit Property
            _TT_AVERAGE = value
            OnPropertyChanged(PropertyChangedArgs.TT_AVERAGE)
        End Set
        Get
            Return _TT_AVERAGE
        End Get
    End Property
    Public Property TT_AVERAGEDURATION As String Implements IRepository.TT_AVERAGEDURATION

        Set(value As String)
            ' Case matters. "Avg" over "AVG" counts as a change, so this text is stored and
            ' announced even though only the letter case differs.
            If String.Equals(_TT_AVERAGEDURATION, value, StringComparison.Ordinal) Then Exit Property
            _TT_AVERAGEDURATION = value
            OnPropertyChanged(PropertyChangedArgs.TT_AVERAGEDURATION)
        End Set
        Get
            Return _TT_AVERAGEDURATION
        End Get
    End Property
    Public Property TT_AVERAGEORDER As String Implements IRepository.TT_AVERAGEORDER

        Set(value As String)
            ' Assigning many texts one after another raises up to one notification per text, and
            ' none for texts that already held the same value.
            If String.Equals(_TT_AVERAGEORDER, value, StringComparison.Ordinal) Then Exit Property
            _TT_AVERAGEORDER = value
            OnPropertyChanged(PropertyChangedArgs.TT_AVERAGEORDER)
        End Set
        Get
            Return _TT_AVERAGEORDER
        End Get
    End Property
    Public Property TT_BACK As String Implements IRepository.TT_BACK

        Set(value As String)
            ' TT_BACK and the longer TT_BACK texts below are kept apart. Changing TT_BACK does not
            ' refresh TT_BACKTOLIST or TT_BACKTOMENU.
            If String.Equals(_TT_BACK, value, StringComparison.Ordinal) Then Exit Property
            _TT_BACK = value
            OnPropertyChanged(PropertyChangedArgs.TT_BACK)
        End Set
        Get
            Return _TT_BACK
        End Get
    End Property
    Public Property TT_BACKGROUNDEND As String Implements IRepository.TT_BACKGROUNDEND

        Set(value As String)
            ' TT_BACKGROUNDEND and TT_BACKGROUNDSTART are separate texts. A screen showing both as
            ' a range needs each one assigned before both show new values.
            If String.Equals(_TT_BACKGROUNDEND, value, StringComparison.Ordinal) Then Exit Property
            _TT_BACKGROUNDEND = value
            OnPropertyChanged(PropertyChangedArgs.TT_BACKGROUNDEND)
        End Set
        Get
            Return _TT_BACKGROUNDEND
        End Get
    End Property
    Public Property TT_BACKGROUNDSTART As String Implements IRepository.TT_BACKGROUNDSTART

        Set(value As String)
            If String.Equals(_TT_BACKGROUNDSTART, value, StringComparison.Ordinal) Then Exit Property
            _TT_BACKGROUNDSTART = value
            OnPropertyChanged(PropertyChangedArgs.TT_BACKGROUNDSTART)
        End Set
        Get
            Return _TT_BACKGROUNDSTART
        End Get
    End Property
    Public Property TT_BACKOFFICE As String Implements IRepository.TT_BACKOFFICE

        Set(value As String)
            ' The comparison reads the field, not the getter, so it always checks against the last
            ' value actually stored by this setter.
            If String.Equals(_TT_BACKOFFICE, value, StringComparison.Ordinal) Then Exit Property
            _TT_BACKOFFICE = value
            OnPropertyChanged(PropertyChangedArgs.TT_BACKOFFICE)
        End Set
        Get
            Return _TT_BACKOFFICE
        End Get
    End Property
    Public Property TT_BACKSPACEBUTTON As String Implements IRepository.TT_BACKSPACEBUTTON

        Set(value As String)
            ' Ordinal comparison compares UTF-16 code units one by one. Strings of different
            ' lengths, such as "Del" and "Delete", are always unequal and so always notify.
            If String.Equals(_TT_BACKSPACEBUTTON, value, StringComparison.Ordinal) Then Exit Property
            _TT_BACKSPACEBUTTON = value
            OnPropertyChanged(PropertyChangedArgs.TT_BACKSPACEBUTTON)
        End Set
        Get
            Return _TT_BACKSPACEBUTTON
        End Get
    End Property
    Public Property TT_BACKTOLIST As String Implements IRepository.TT_BACKTOLIST

        Set(value As String)
            If String.Equals(_TT_BACKTOLIST, value, StringComparison.Ordinal) Then Exit Property
            _TT_BACKTOLIST = value
            OnPropertyChanged(PropertyChangedArgs.TT_BACKTOLIST)
        End Set
        Get
            Return _TT_BACKTOLIST
        End Get
    End Property
    Public Property TT_BACKTOMENU As String Implements IRepository.TT_BACKTOMENU

        Set(value As String)
            ' TT_BACKTOMENU and TT_BACKTOLIST each notify only under their own name, even when
            ' both are usually assigned together.
            If String.Equals(_TT_BACKTOMENU, value, StringComparison.Ordinal) Then Exit Property
            _TT_BACKTOMENU = value
            OnPropertyChanged(PropertyChangedArgs.TT_BACKTOMENU)
        End Set
        Get
            Return _TT_BACKTOMENU
        End Get
    End Property
    Public Property TT_BADGEID As String Implements IRepository.TT_BADGEID

        Set(value As String)
            If String.Equals(_TT_BADGEID, value, StringComparison.Ordinal) Then Exit Property
            _TT_BADGEID = value
            OnPropertyChanged(PropertyChangedArgs.TT_BADGEID)
        End Set
        Get
            Return _TT_BADGEID
        End Get
    End Property
    Public Property TT_BALANCE As String Implements IRepository.TT_BALANCE

        Set(value As String)
            ' TT_BALANCE and TT_BALANCEDUE are independent. Assigning TT_BALANCE leaves
            ' TT_BALANCEDUE unchanged and unannounced.
            If String.Equals(_TT_BALANCE, value, StringComparison.Ordinal) Then Exit Property
            _TT_BALANCE = value
            OnPropertyChanged(PropertyChangedArgs.TT_BALANCE)
        End Set
        Get
            Return _TT_BALANCE
        End Get
    End Property
    Public Property TT_BALANCEDUE As String Implements IRepository.TT_BALANCEDUE

        Set(value As String)
            If String.Equals(_TT_BALANCEDUE, value, StringComparison.Ordinal) Then Exit Property
            _TT_BALANCEDUE = value
            OnPropertyChanged(PropertyChangedArgs.TT_BALANCEDUE)
        End Set
        Get
            Return _TT_BALANCEDUE
        End Get
    End Property
    Public Property TT_BANK As String Implements IRepository.TT_BANK

        Set(value As String)
            ' An empty string set over an empty string compares equal and exits. So clearing a
            ' text that is already empty raises nothing.
            If String.Equals(_TT_BANK, value, StringComparison.Ordinal) Then Exit Property
            _TT_BANK = value
            OnPropertyChanged(PropertyChangedArgs.TT_BANK)
        End Set
        Get
            Return _TT_BANK
        End Get
    End Property
    Public Property TT_BANKREPORT As String Implements IRepository.TT_BANKREPORT

        Set(value As String)
            If String.Equals(_TT_BANKREPORT, value, StringComparison.Ordinal) Then Exit Property
            _TT_BANKREPORT = value
            OnPropertyChanged(PropertyChangedArgs.TT_BANKREPORT)
        End Set
        Get
            Return _TT_BANKREPORT
        End Get
    End Property
    Public Property TT_BARCODE As String Implements IRepository.TT_BARCODE

        Set(value As String)
            ' The text is compared as a whole string, never parsed. "0123" over "123" counts as a
            ' change.
            If String.Equals(_TT_BARCODE, value, StringComparison.Ordinal) Then Exit Property
            _TT_BARCODE = value
            OnPropertyChanged(PropertyChangedArgs.TT_BARCODE)
        End Set
        Get
            Return _TT_BARCODE
        End Get
    End Property
    Public Property TT_BARITEMSALESREPORT As String Implements IRepository.TT_BARITEMSALESREPORT

        Set(value As String)
            If String.Equals(_TT_BARITEMSALESREPORT, value, StringComparison.Ordinal) Then Exit Property
            _TT_BARITEMSALESREPORT = value
            OnPropertyChanged(PropertyChangedArgs.TT_BARITEMSALESREPORT)
        End Set
        Get
            Return _TT_BARITEMSALESREPORT
        End Get
    End Property
    Public Property TT_BARMENU As String Implements IRepository.TT_BARMENU

        Set(value As String)
            ' TT_BARMENU, TT_BARTAB and TT_BARTABS differ by only a few letters. Each property
            ' here reads, writes and announces only the field and PropertyChangedArgs member whose
            ' name matches its own exactly.
            If String.Equals(_TT_BARMENU, value, StringComparison.Ordinal) Then Exit Property
            _TT_BARMENU = value
            OnPropertyChanged(PropertyChangedArgs.TT_BARMENU)
        End Set
        Get
            Return _TT_BARMENU
        End Get
    End Property
    Public Property TT_BARTAB As String Implements IRepository.TT_BARTAB

        Set(value As String)
            If String.Equals(_TT_BARTAB, value, StringComparison.Ordinal) Then Exit Property
            _TT_BARTAB = value
            OnPropertyChanged(PropertyChangedArgs.TT_BARTAB)
        End Set
        Get
            Return _TT_BARTAB
        End Get
    End Property
    ''' <summary>
    ''' The mixed case of this name is kept alike in the field, the property, the interface member
    ''' and the PropertyChangedArgs member. The notification carries the name from
    ''' PropertyChangedArgs.TT_BarTabId, so that member must stay in step with the property if
    ''' either is renamed.
    ''' </summary>
    Public Property TT_BarTabId As String Implements IRepository.TT_BarTabId
        Set(value As String)
            ' The same ordinal check applies under the mixed-case name. "Id" and "ID" stored in
            ' this text are different values.
            If String.Equals(_TT_BarTabId, value, StringComparison.Ordinal) Then Exit Property
            _TT_BarTabId = value
            OnPropertyChanged(PropertyChangedArgs.TT_BarTabId)
        End Set
        Get
            Return _TT_BarTabId
        End Get
    End Property
    Public Property TT_BARTABLIMIT As String Implements IRepository.TT_BARTABLIMIT

        Set(value As String)
            ' TT_BARTABLIMIT holds a text like every other property here. It stores no number, so
            ' no limit is checked in this setter.
            If String.Equals(_TT_BARTABLIMIT, value, StringComparison.Ordinal) Then Exit Property
            _TT_BARTABLIMIT = value
            OnPropertyChanged(PropertyChangedArgs.TT_BARTABLIMIT)
        End Set
        Get
            Return _TT_BARTABLIMIT
        End Get
    End Property
    Public Property TT_BARTABOPTIONS As String Implements IRepository.TT_BARTABOPTIONS

        Set(value As String)
            If String.Equals(_TT_BARTABOPTIONS, value, StringComparison.Ordinal) Then Exit Property
            _TT_BARTABOPTIONS = value
            OnPropertyChanged(PropertyChangedArgs.TT_BARTABOPTIONS)
        End Set
        Get
            Return _TT_BARTABOPTIONS
        End Get
    End Property
    Public Property TT_BARTABS As String Implements IRepository.TT_BARTABS

        Set(value As String)
            ' TT_BARTABS and TT_BARTAB are separate properties, each with its own field, so a
            ' change to one never refreshes the other.
            If String.Equals(_TT_BARTABS, value, StringComparison.Ordinal) Then Exit Property
            _TT_BARTABS = value
            OnPropertyChanged(PropertyChangedArgs.TT_BARTABS)
        End Set
        Get
            Return _TT_BARTABS
        End Get
    End Property
    Public Property TT_BATCH As String Implements IRepository.TT_BATCH

        Set(value As String)
            ' TT_BATCH and TT_BATCHSETTLEMENT are checked and stored separately. A screen using
            ' both must have both assigned.
            If String.Equals(_TT_BATCH, value, StringComparison.Ordinal) Then Exit Property
            _TT_BATCH = value
            OnPropertyChanged(PropertyChangedArgs.TT_BATCH)
        End Set
        Get
            Return _TT_BATCH
        End Get
    End Property
    Public Property TT_BATCHSETTLEMENT As String Implements IRepository.TT_BATCHSETTLEMENT

        Set(value As String)
            If String.Equals(_TT_BATCHSETTLEMENT, value, StringComparison.Ordinal) Then Exit Property
            _TT_BATCHSETTLEMENT = value
            OnPropertyChanged(PropertyChangedArgs.TT_BATCHSETTLEMENT)
        End Set
        Get
            Return _TT_BATCHSETTLEMENT
        End Get
    End Property
    ''' <summary>
    ''' TT_BEVERAGESELECTIONREQUIRED and TT_BEVERAGESELECTIONREQUIREDFOR are independent texts.
    ''' Assigning one leaves the other unchanged and unannounced.
    ''' </summary>
    Public Property TT_BEVERAGESELECTIONREQUIRED As String Implements IRepository.TT_BEVERAGESELECTIONREQUIRED

        Set(value As String)
            ' Replacing one of these two beverage texts leaves the other as it was, even if the
            ' new text refers to it.
            If String.Equals(_TT_BEVERAGESELECTIONREQUIRED, value, StringComparison.Ordinal) Then Exit Property
            _TT_BEVERAGESELECTIONREQUIRED = value
            OnPropertyChanged(PropertyChangedArgs.TT_BEVERAGESELECTIONREQUIRED)
        End Set
        Get
            Return _TT_BEVERAGESELECTIONREQUIRED
        End Get
    End Property
    Public Property TT_BEVERAGESELECTIONREQUIREDFOR As String Implements IRepository.TT_BEVERAGESELECTIONREQUIREDFOR

        Set(value As String)
            If String.Equals(_TT_BEVERAGESELECTIONREQUIREDFOR, value, StringComparison.Ordinal) Then Exit Property
            _TT_BEVERAGESELECTIONREQUIREDFOR = value
            OnPropertyChanged(PropertyChangedArgs.TT_BEVERAGESELECTIONREQUIREDFOR)
        End Set
        Get
            Return _TT_BEVERAGESELECTIONREQUIREDFOR
        End Get
    End Property
    Public Property TT_BLOCK As String Implements IRepository.TT_BLOCK

        Set(value As String)
            ' TT_BLOCK and TT_BLOCKNUMBER are separate. Assigning TT_BLOCK does not announce
            ' TT_BLOCKNUMBER.
            If String.Equals(_TT_BLOCK, value, StringComparison.Ordinal) Then Exit Property
            _TT_BLOCK = value
            OnPropertyChanged(PropertyChangedArgs.TT_BLOCK)
        End Set
        Get
            Return _TT_BLOCK
        End Get
    End Property
    Public Property TT_BLOCKNUMBER As String Implements IRepository.TT_BLOCKNUMBER

        Set(value As String)
            If String.Equals(_TT_BLOCKNUMBER, value, StringComparison.Ordinal) Then Exit Property
            _TT_BLOCKNUMBER = value
            OnPropertyChanged(PropertyChangedArgs.TT_BLOCKNUMBER)
        End Set
        Get
            Return _TT_BLOCKNUMBER
        End Get
    End Property
    Public Property TT_BONUSTODATE As String Implements IRepository.TT_BONUSTODATE

        Set(value As String)
            If String.Equals(_TT_BONUSTODATE, value, StringComparison.Ordinal) Then Exit Property
            _TT_BONUSTODATE = value
            OnPropertyChanged(PropertyChangedArgs.TT_BONUSTODATE)
        End Set
        Get
            Return _TT_BONUSTODATE
        End Get
    End Property
    Public Property TT_BULKITEMWEIGHTENTRY As String Implements IRepository.TT_BULKITEMWEIGHTENTRY

        Set(value As String)
            ' Like every setter in this file, nothing is checked here but equality. Any string,
            ' however long, including Nothing, is accepted and stored.
            If String.Equals(_TT_BULKITEMWEIGHTENTRY, value, StringComparison.Ordinal) Then Exit Property
            _TT_BULKITEMWEIGHTENTRY = value
            OnPropertyChanged(PropertyChangedArgs.TT_BULKITEMWEIGHTENTRY)
        End Set
        Get
            Return _TT_BULKITEMWEIGHTENTRY
        End Get
    End Property
    Public Property TT_BUSINESSNAME As String Implements IRepository.TT_BUSINESSNAME

        Set(value As String)
            If String.Equals(_TT_BUSINESSNAME, value, StringComparison.Ordinal) Then Exit Property
            _TT_BUSINESSNAME = value
            OnPropertyChanged(PropertyChangedArgs.TT_BUSINESSNAME)
        End Set
        Get
            Return _TT_BUSINESSNAME
        End Get
    End Property
    Public Property TT_CALLAVOICENUMBERFORAUTHORIZATION As String Implements IRepository.TT_CALLAVOICENUMBERFORAUTHORIZATION

        Set(value As String)
            ' Long texts are compared in full. A difference in only the last character still
            ' counts as a change and notifies.
            If String.Equals(_TT_CALLAVOICENUMBERFORAUTHORIZATION, value, StringComparison.Ordinal) Then Exit Property
            _TT_CALLAVOICENUMBERFORAUTHORIZATION = value
            OnPropertyChanged(PropertyChangedArgs.TT_CALLAVOICENUMBERFORAUTHORIZATION)
        End Set
        Get
            Return _TT_CALLAVOICENUMBERFORAUTHORIZATION
        End Get
    End Property
    Public Property TT_CALLCENTER As String Implements IRepository.TT_CALLCENTER

        Set(value As String)
            ' TT_CALLCENTER, TT_CALLCENTERMESSAGES and TT_CALLCENTERORDER each keep their own
            ' value, so assigning the shorter name does not touch the longer ones.
            If String.Equals(_TT_CALLCENTER, value, StringComparison.Ordinal) Then Exit Property
            _TT_CALLCENTER = value
            OnPropertyChanged(PropertyChangedArgs.TT_CALLCENTER)
        End Set
        Get
            Return _TT_CALLCENTER
        End Get
    End Property
    Public Property TT_CALLCENTERMESSAGES As String Implements IRepository.TT_CALLCENTERMESSAGES

        Set(value As String)
            If String.Equals(_TT_CALLCENTERMESSAGES, value, StringComparison.Ordinal) Then Exit Property
            _TT_CALLCENTERMESSAGES = value
            OnPropertyChanged(PropertyChangedArgs.TT_CALLCENTERMESSAGES)
        End Set
        Get
            Return _TT_CALLCENTERMESSAGES
        End Get
    End Property
    Public Property TT_CALLCENTERORDER As String Implements IRepository.TT_CALLCENTERORDER

        Set(value As String)
            If String.Equals(_TT_CALLCENTERORDER, value, StringComparison.Ordinal) Then Exit Property
            _TT_CALLCENTERORDER = value
            OnPropertyChanged(PropertyChangedArgs.TT_CALLCENTERORDER)
        End Set
        Get
            Return _TT_CALLCENTERORDER
        End Get
    End Property
    ''' <summary>
    ''' TT_CANCEL, TT_CANCELBUTTON, TT_CANCELED and the other TT_CANCEL texts are separate fields
    ''' with separate setters. Changing one notifies only for that one, so a screen bound to
    ''' TT_CANCEL does not refresh when TT_CANCELBUTTON changes.
    ''' </summary>
    Public Property TT_CANCEL As String Implements IRepository.TT_CANCEL

        Set(value As String)
            ' Setting "Cancel" over "Cancel" exits at once. A second identical assignment during a
            ' refresh of every text therefore costs nothing and raises nothing.
            If String.Equals(_TT_CANCEL, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCEL = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCEL)
        End Set
        Get
            Return _TT_CANCEL
        End Get
    End Property
    Public Property TT_CANCELAMOUNT As String Implements IRepository.TT_CANCELAMOUNT

        Set(value As String)
            If String.Equals(_TT_CANCELAMOUNT, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELAMOUNT = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELAMOUNT)
        End Set
        Get
            Return _TT_CANCELAMOUNT
        End Get
    End Property
    Public Property TT_CANCELBUTTON As String Implements IRepository.TT_CANCELBUTTON

        Set(value As String)
            ' TT_CANCELBUTTON notifies only under its own name, so a screen bound to TT_CANCEL
            ' keeps its text when only this one changes.
            If String.Equals(_TT_CANCELBUTTON, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELBUTTON = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELBUTTON)
        End Set
        Get
            Return _TT_CANCELBUTTON
        End Get
    End Property
    Public Property TT_CANCELCLOCKOUT As String Implements IRepository.TT_CANCELCLOCKOUT

        Set(value As String)
            If String.Equals(_TT_CANCELCLOCKOUT, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELCLOCKOUT = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELCLOCKOUT)
        End Set
        Get
            Return _TT_CANCELCLOCKOUT
        End Get
    End Property
    Public Property TT_CANCELDELIVERY As String Implements IRepository.TT_CANCELDELIVERY

        Set(value As String)
            If String.Equals(_TT_CANCELDELIVERY, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELDELIVERY = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELDELIVERY)
        End Set
        Get
            Return _TT_CANCELDELIVERY
        End Get
    End Property
    Public Property TT_CANCELDEPOSIT As String Implements IRepository.TT_CANCELDEPOSIT

        Set(value As String)
            If String.Equals(_TT_CANCELDEPOSIT, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELDEPOSIT = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELDEPOSIT)
        End Set
        Get
            Return _TT_CANCELDEPOSIT
        End Get
    End Property
    Public Property TT_CANCELED As String Implements IRepository.TT_CANCELED

        Set(value As String)
            ' TT_CANCELED is its own text, separate from TT_CANCEL. The shared start of the name
            ' links nothing in the code.
            If String.Equals(_TT_CANCELED, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELED = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELED)
        End Set
        Get
            Return _TT_CANCELED
        End Get
    End Property
    Public Property TT_CANCELMANUALCARDENTRY As String Implements IRepository.TT_CANCELMANUALCARDENTRY

        Set(value As String)
            If String.Equals(_TT_CANCELMANUALCARDENTRY, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELMANUALCARDENTRY = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELMANUALCARDENTRY)
        End Set
        Get
            Return _TT_CANCELMANUALCARDENTRY
        End Get
    End Property
    Public Property TT_CANCELORDER As String Implements IRepository.TT_CANCELORDER

        Set(value As String)
            ' TT_CANCELORDER is separate from the two confirmation texts below. Changing it
            ' announces neither of them.
            If String.Equals(_TT_CANCELORDER, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELORDER = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELORDER)
        End Set
        Get
            Return _TT_CANCELORDER
        End Get
    End Property
    ''' <summary>
    ''' TT_CANCELORDERCONFIRMATION and TT_CANCELORDERCONFIRMATIONTEXT are stored and announced
    ''' separately. A screen showing both needs both assigned before each shows its new text.
    ''' </summary>
    Public Property TT_CANCELORDERCONFIRMATION As String Implements IRepository.TT_CANCELORDERCONFIRMATION

        Set(value As String)
            If String.Equals(_TT_CANCELORDERCONFIRMATION, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELORDERCONFIRMATION = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELORDERCONFIRMATION)
        End Set
        Get
            Return _TT_CANCELORDERCONFIRMATION
        End Get
    End Property
    Public Property TT_CANCELORDERCONFIRMATIONTEXT As String Implements IRepository.TT_CANCELORDERCONFIRMATIONTEXT

        Set(value As String)
            ' The comparison covers the whole text, so a changed word anywhere in a long
            ' confirmation message counts as a change.
            If String.Equals(_TT_CANCELORDERCONFIRMATIONTEXT, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELORDERCONFIRMATIONTEXT = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELORDERCONFIRMATIONTEXT)
        End Set
        Get
            Return _TT_CANCELORDERCONFIRMATIONTEXT
        End Get
    End Property
    Public Property TT_CANCELPAYMENT As String Implements IRepository.TT_CANCELPAYMENT

        Set(value As String)
            If String.Equals(_TT_CANCELPAYMENT, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELPAYMENT = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELPAYMENT)
        End Set
        Get
            Return _TT_CANCELPAYMENT
        End Get
    End Property
    Public Property TT_CANCELPAYOUT As String Implements IRepository.TT_CANCELPAYOUT

        Set(value As String)
            If String.Equals(_TT_CANCELPAYOUT, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELPAYOUT = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELPAYOUT)
        End Set
        Get
            Return _TT_CANCELPAYOUT
        End Get
    End Property
    Public Property TT_CANCELPRICECHANGE As String Implements IRepository.TT_CANCELPRICECHANGE

        Set(value As String)
            ' As with the other TT_CANCEL texts, the stored value is exactly what was last
            ' assigned and is returned unchanged by the getter.
            If String.Equals(_TT_CANCELPRICECHANGE, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELPRICECHANGE = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELPRICECHANGE)
        End Set
        Get
            Return _TT_CANCELPRICECHANGE
        End Get
    End Property
    Public Property TT_CANCELRESERVATION As String Implements IRepository.TT_CANCELRESERVATION

        Set(value As String)
            If String.Equals(_TT_CANCELRESERVATION, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELRESERVATION = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELRESERVATION)
        End Set
        Get
            Return _TT_CANCELRESERVATION
        End Get
    End Property
    Public Property TT_CANCELSERVERTRANSFER As String Implements IRepository.TT_CANCELSERVERTRANSFER

        Set(value As String)
            If String.Equals(_TT_CANCELSERVERTRANSFER, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELSERVERTRANSFER = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELSERVERTRANSFER)
        End Set
        Get
            Return _TT_CANCELSERVERTRANSFER
        End Get
    End Property
    Public Property TT_CANCELTAB As String Implements IRepository.TT_CANCELTAB

        Set(value As String)
            ' TT_CANCELTAB and TT_BARTAB are separate texts with separate fields. Assigning one
            ' never refreshes the other.
            If String.Equals(_TT_CANCELTAB, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELTAB = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELTAB)
        End Set
        Get
            Return _TT_CANCELTAB
        End Get
    End Property
    Public Property TT_CANCELVOID As String Implements IRepository.TT_CANCELVOID

        Set(value As String)
            If String.Equals(_TT_CANCELVOID, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELVOID = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELVOID)
        End Set
        Get
            Return _TT_CANCELVOID
        End Get
    End Property
    ''' <summary>
    ''' The last text in this range. Like every setter above, it announces only its own name, and
    ''' only when the ordinal comparison finds a difference.
    ''' </summary>
    Public Property TT_CANCELWEIGHTENTRY As String Implements IRepository.TT_CANCELWEIGHTENTRY

        Set(value As String)
            ' The same three steps apply here, so nothing runs after this check when the new text
            ' equals the stored one.
            If String.Equals(_TT_CANCELWEIGHTENTRY, value, StringComparison.Ordinal) Then Exit Property
            _TT_CANCELWEIGHTENTRY = value
            OnPropertyChanged(PropertyChangedArgs.TT_CANCELWEIGHTENTRY)
        End Set
        Get
            ' Returns the last stored text as is. Until it is first assigned, this is whatever the
            ' field holds, which for a String field with no initial value is Nothing.
            Return _TT_CANCELWEIGHTENTRY
        End Get
    End Property

End Class
