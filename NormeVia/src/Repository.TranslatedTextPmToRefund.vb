' Exposes a block of String properties, each kept in a private field named like the property with
' a leading underscore and each implementing the IRepository member of the same name. Reading a
' property returns its field unchanged. Writing one first compares the incoming text with the
' stored text by ordinal rules and stops there when they match. Otherwise it stores the value and
' then calls OnPropertyChanged with the DalneTra.RepositoryPropertyChangedArgs member of the same
' name, so that INotifyPropertyChanged observers hear only of real changes. The properties share
' no state, so they may be set in any order and setting one never touches another.
Partial Public Class Repository
    Implements System.ComponentModel.INotifyPropertyChanged, IRepository

    ''' <summary>
    ''' TT_PM keeps its own backing field, so assigning it leaves every other property in the block,
    ''' and their notifications, untouched.
    ''' </summary>
    Public Property TT_PM As String Implements IRepository.TT_PM
        Get
            ' The field comes back exactly as stored: Nothing reads back as Nothing and an empty
            ' string as empty, with no default put in its place.
            Return _TT_PM
        End Get
        Set(ByVal Value As String)
            ' Ordinal comparison looks at character codes one by one, so "PM" and "pm" differ, the
            ' guard is passed, and the new casing is stored and announced.
            If String.Equals(_TT_PM, Value, StringComparison.Ordinal) Then
                ' Returning here skips both the store and the notification, so an observer that
                ' writes an equal value back never causes a second change notice.
                Return
            End If
            ' The field is updated before the notification so that a handler reading TT_PM during
            ' the callback already sees the new value.
            _TT_PM = Value
            ' The args member must carry the property's own name; a mismatched member would report
            ' a change to another property while this one went unannounced.
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PM)
        End Set
    End Property
    ''' <summary>
    ''' The value is kept as plain text, so whatever figures it holds are neither parsed nor checked
    ''' on the way in.
    ''' </summary>
    Public Property TT_POSITIONPIXELS As String Implements IRepository.TT_POSITIONPIXELS
        Get
            Return _TT_POSITIONPIXELS
        End Get
        Set(ByVal Value As String)
            ' Since the check is textual, "10" replacing "010" or "10.0" counts as a change and
            ' notifies, even though the numbers are equal.
            If String.Equals(_TT_POSITIONPIXELS, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_POSITIONPIXELS = Value
            ' Exactly one notification follows each assignment that gets past the guard, and none
            ' follows one that does not.
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_POSITIONPIXELS)
        End Set
    End Property
    Public Property TT_POSSTATION As String Implements IRepository.TT_POSSTATION
        Get
            Return _TT_POSSTATION
        End Get
        Set(ByVal Value As String)
            ' The shared String.Equals is used rather than an instance call on the field, so a
            ' field that is still Nothing is compared without throwing, and Nothing against
            ' Nothing counts as equal.
            If String.Equals(_TT_POSSTATION, Value, StringComparison.Ordinal) Then
                Return
            End If
            ' The stored reference is simply replaced; no merging with the old text takes place,
            ' and because strings are immutable no caller can alter the stored text in place.
            _TT_POSSTATION = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_POSSTATION)
        End Set
    End Property
    Public Property TT_POSSTATIONID As String Implements IRepository.TT_POSSTATIONID
        Get
            Return _TT_POSSTATIONID
        End Get
        Set(ByVal Value As String)
            ' Nothing and "" are unequal under String.Equals, so moving from Nothing to an empty
            ' string, or back, is treated as a change and raises a notification.
            If String.Equals(_TT_POSSTATIONID, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_POSSTATIONID = Value
            ' Worked through: assigning "A", then "B", then "A" raises three notifications,
            ' because each value differs from the one stored just before it.
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_POSSTATIONID)
        End Set
    End Property
    Public Property TT_POSTALCODE As String Implements IRepository.TT_POSTALCODE
        Get
            Return _TT_POSTALCODE
        End Get
        Set(ByVal Value As String)
            ' Nothing is trimmed before the compare, so "12345 " with a trailing space differs
            ' from "12345", and storing one after the other notifies.
            If String.Equals(_TT_POSTALCODE, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_POSTALCODE = Value
            ' Because the text is stored exactly as passed, spaces included, a caller that wants
            ' trimmed text must trim it before assigning.
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_POSTALCODE)
        End Set
    End Property
    Public Property TT_PRACTICEMODE As String Implements IRepository.TT_PRACTICEMODE
        Get
            Return _TT_PRACTICEMODE
        End Get
        Set(ByVal Value As String)
            ' The current culture plays no part in this check: under ordinal rules "ß" and "ss"
            ' are different, so a given pair of values gives the same result on any machine.
            If String.Equals(_TT_PRACTICEMODE, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRACTICEMODE = Value
            ' If a handler run from this call assigns a different value to TT_PRACTICEMODE, the
            ' setter runs again nested and notifies again; if it assigns the same value, it stops
            ' at the guard.
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRACTICEMODE)
        End Set
    End Property
    ''' <summary>
    ''' The Implements clause binds this property to its IRepository member, so code holding only an
    ''' IRepository reference still goes through this guarded setter, and the String type here must
    ''' stay in step with the interface.
    ''' </summary>
    Public Property TT_PRACTICEMODEDISABLED As String Implements IRepository.TT_PRACTICEMODEDISABLED
        Get
            Return _TT_PRACTICEMODEDISABLED
        End Get
        Set(ByVal Value As String)
            ' Ordinal comparison does not normalize Unicode, so an accented letter written as one
            ' code point and the same letter written as base plus combining mark are distinct, and
            ' swapping them notifies.
            If String.Equals(_TT_PRACTICEMODEDISABLED, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRACTICEMODEDISABLED = Value
            ' Assigning "On" twice in a row: the first call stores and notifies, the second finds
            ' the field equal and returns at the guard, so observers see one change.
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRACTICEMODEDISABLED)
        End Set
    End Property
    ''' <summary>
    ''' Adding a property to this block means repeating this shape with a field carrying a leading
    ''' underscore and an args member of the same name, keeping all three names matched.
    ''' </summary>
    Public Property TT_PRACTICEMODEENABLED As String Implements IRepository.TT_PRACTICEMODEENABLED
        Get
            Return _TT_PRACTICEMODEENABLED
        End Get
        Set(ByVal Value As String)
            ' String.Equals gives the same answer whichever operand comes first, including when
            ' either side is Nothing, so the order of field and Value here does not matter.
            If String.Equals(_TT_PRACTICEMODEENABLED, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRACTICEMODEENABLED = Value
            ' The notification is the last step, so if the call throws, TT_PRACTICEMODEENABLED
            ' already holds the new value and the store is not undone.
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRACTICEMODEENABLED)
        End Set
    End Property
    ''' <summary>
    ''' Reading TT_PREAUTH has no side effects, so reading it any number of times never raises a
    ''' notification.
    ''' </summary>
    Public Property TT_PREAUTH As String Implements IRepository.TT_PREAUTH
        Get
            Return _TT_PREAUTH
        End Get
        Set(ByVal Value As String)
            ' Comparison is by content, not by reference: two separate string instances with the
            ' same characters are equal here and the setter returns.
            If String.Equals(_TT_PREAUTH, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PREAUTH = Value
            ' Because unchanged assignments return early, the count of notifications for
            ' TT_PREAUTH equals the count of real value changes, not the count of writes.
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PREAUTH)
        End Set
    End Property
    Public Property TT_PREAUTHORIZECARD As String Implements IRepository.TT_PREAUTHORIZECARD
        Get
            Return _TT_PREAUTHORIZECARD
        End Get
        Set(ByVal Value As String)
            ' An empty string is a value like any other: setting "" over "" returns, while setting
            ' "" over any non-empty text stores and notifies.
            If String.Equals(_TT_PREAUTHORIZECARD, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PREAUTHORIZECARD = Value
            ' Renaming TT_PREAUTHORIZECARD means renaming its field, its interface member and its
            ' args member together, so that the name announced still matches the property.
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PREAUTHORIZECARD)
        End Set
    End Property
    Public Property TT_PREAUTHTRANSACTIONALREADYCAPTURED As String Implements IRepository.TT_PREAUTHTRANSACTIONALREADYCAPTURED
        Get
            Return _TT_PREAUTHTRANSACTIONALREADYCAPTURED
        End Get
        Set(ByVal Value As String)
            ' Whitespace alone makes a difference: a single space and an empty string are unequal,
            ' so the space is stored and announced.
            If String.Equals(_TT_PREAUTHTRANSACTIONALREADYCAPTURED, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PREAUTHTRANSACTIONALREADYCAPTURED = Value
            ' Only this one property is announced; changing several properties in a row yields one
            ' notification per real change, in the order the assignments were made.
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PREAUTHTRANSACTIONALREADYCAPTURED)
        End Set
    End Property
    Public Property TT_PREFERREDSECTION As String Implements IRepository.TT_PREFERREDSECTION
        Get
            Return _TT_PREFERREDSECTION
        End Get
        Set(ByVal Value As String)
            ' Line endings are compared literally, so text ending in a carriage return and line
            ' feed differs from the same text ending in a bare line feed.
            If String.Equals(_TT_PREFERREDSECTION, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PREFERREDSECTION = Value
            ' The only check before the store is equality; any text, including long or multi-line
            ' strings, is accepted as given.
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PREFERREDSECTION)
        End Set
    End Property
    Public Property TT_PREP As String Implements IRepository.TT_PREP
        Get
            Return _TT_PREP
        End Get
        Set(ByVal Value As String)
            ' A change of case only, such as "Prep" to "prep", passes this guard and notifies,
            ' since ordinal rules do not fold case.
            If String.Equals(_TT_PREP, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PREP = Value
            ' Each setter in this block calls OnPropertyChanged from a single place after the
            ' store, so no path stores without notifying or notifies without storing.
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PREP)
        End Set
    End Property
    Public Property TT_PREPPRINTER As String Implements IRepository.TT_PREPPRINTER
        Get
            Return _TT_PREPPRINTER
        End Get
        Set(ByVal Value As String)
            ' Case and Unicode-form variants of the same text count as new values here, so a
            ' caller that wants them treated alike must normalize before assigning.
            If String.Equals(_TT_PREPPRINTER, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PREPPRINTER = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PREPPRINTER)
        End Set
    End Property
    Public Property TT_PREPPRINTEROVERRIDEMESSAGE As String Implements IRepository.TT_PREPPRINTEROVERRIDEMESSAGE
        Get
            Return _TT_PREPPRINTEROVERRIDEMESSAGE
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PREPPRINTEROVERRIDEMESSAGE, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PREPPRINTEROVERRIDEMESSAGE = Value
            ' Worked through: with the field at "X", assigning "X" returns; assigning "Y" stores
            ' it and notifies once; then assigning Nothing stores Nothing and notifies again.
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PREPPRINTEROVERRIDEMESSAGE)
        End Set
    End Property
    ''' <summary>
    ''' This is one String like the rest, so any list it carries as text is compared and replaced as
    ''' a whole; changing one entry means assigning the full new text.
    ''' </summary>
    Public Property TT_PREPPRINTERS As String Implements IRepository.TT_PREPPRINTERS
        Get
            Return _TT_PREPPRINTERS
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PREPPRINTERS, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PREPPRINTERS = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PREPPRINTERS)
        End Set
    End Property
    Public Property TT_PREPTICKETS As String Implements IRepository.TT_PREPTICKETS
        Get
            Return _TT_PREPTICKETS
        End Get
        Set(ByVal Value As String)
            ' With the guard placed before the store, an equal value is never written, so the
            ' field keeps the reference it already had until the text really changes.
            If String.Equals(_TT_PREPTICKETS, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PREPTICKETS = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PREPTICKETS)
        End Set
    End Property
    Public Property TT_PRESSABUTTONTOCHANGETHECOLOR As String Implements IRepository.TT_PRESSABUTTONTOCHANGETHECOLOR
        Get
            Return _TT_PRESSABUTTONTOCHANGETHECOLOR
        End Get
        Set(ByVal Value As String)
            ' Punctuation is part of the value: adding or dropping a trailing full stop makes the
            ' text unequal, so it is stored and announced.
            If String.Equals(_TT_PRESSABUTTONTOCHANGETHECOLOR, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRESSABUTTONTOCHANGETHECOLOR = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRESSABUTTONTOCHANGETHECOLOR)
        End Set
    End Property
    Public Property TT_PRESSSUBMITTOSPLITTHEORDER As String Implements IRepository.TT_PRESSSUBMITTOSPLITTHEORDER
        Get
            Return _TT_PRESSSUBMITTOSPLITTHEORDER
        End Get
        Set(ByVal Value As String)
            ' The guard compares only against the field, so an assignment turned away as equal
            ' leaves the stored value exactly as it was.
            If String.Equals(_TT_PRESSSUBMITTOSPLITTHEORDER, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRESSSUBMITTOSPLITTHEORDER = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRESSSUBMITTOSPLITTHEORDER)
        End Set
    End Property
    Public Property TT_PRESSTHEBUTTONTORESETTHECASHDRAWER As String Implements IRepository.TT_PRESSTHEBUTTONTORESETTHECASHDRAWER
        Get
            Return _TT_PRESSTHEBUTTONTORESETTHECASHDRAWER
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PRESSTHEBUTTONTORESETTHECASHDRAWER, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRESSTHEBUTTONTORESETTHECASHDRAWER = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRESSTHEBUTTONTORESETTHECASHDRAWER)
        End Set
    End Property
    Public Property TT_PRESSTHEBUTTONTORUNTHEENDOFDAY As String Implements IRepository.TT_PRESSTHEBUTTONTORUNTHEENDOFDAY
        Get
            Return _TT_PRESSTHEBUTTONTORUNTHEENDOFDAY
        End Get
        Set(ByVal Value As String)
            ' Digits from other scripts are distinct under ordinal rules, so text written with
            ' full-width digits never equals the same number written in ASCII digits.
            If String.Equals(_TT_PRESSTHEBUTTONTORUNTHEENDOFDAY, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRESSTHEBUTTONTORUNTHEENDOFDAY = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRESSTHEBUTTONTORUNTHEENDOFDAY)
        End Set
    End Property
    Public Property TT_PRESSTHESETTLEBUTTONANDVOIDTHETRANSACTIONSFIRST As String Implements IRepository.TT_PRESSTHESETTLEBUTTONANDVOIDTHETRANSACTIONSFIRST
        Get
            Return _TT_PRESSTHESETTLEBUTTONANDVOIDTHETRANSACTIONSFIRST
        End Get
        Set(ByVal Value As String)
            ' For long values the guard stays cheap: ordinal equality returns false at once on a
            ' length mismatch and otherwise stops at the first differing character.
            If String.Equals(_TT_PRESSTHESETTLEBUTTONANDVOIDTHETRANSACTIONSFIRST, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRESSTHESETTLEBUTTONANDVOIDTHETRANSACTIONSFIRST = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRESSTHESETTLEBUTTONANDVOIDTHETRANSACTIONSFIRST)
        End Set
    End Property
    Public Property TT_PRESSTOCHANGE As String Implements IRepository.TT_PRESSTOCHANGE
        Get
            Return _TT_PRESSTOCHANGE
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PRESSTOCHANGE, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRESSTOCHANGE = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRESSTOCHANGE)
        End Set
    End Property
    Public Property TT_PRESSTOCHANGEORDERTYPE As String Implements IRepository.TT_PRESSTOCHANGEORDERTYPE
        Get
            Return _TT_PRESSTOCHANGEORDERTYPE
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PRESSTOCHANGEORDERTYPE, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRESSTOCHANGEORDERTYPE = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRESSTOCHANGEORDERTYPE)
        End Set
    End Property
    Public Property TT_PRESSTOSELECT As String Implements IRepository.TT_PRESSTOSELECT
        Get
            Return _TT_PRESSTOSELECT
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PRESSTOSELECT, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRESSTOSELECT = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRESSTOSELECT)
        End Set
    End Property
    ''' <summary>
    ''' As text, any amount keeps its own formatting, so "5.00" and "5" are different values here
    ''' and changing one to the other notifies.
    ''' </summary>
    Public Property TT_PREVIOUSSTARTAMOUNT As String Implements IRepository.TT_PREVIOUSSTARTAMOUNT
        Get
            Return _TT_PREVIOUSSTARTAMOUNT
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PREVIOUSSTARTAMOUNT, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PREVIOUSSTARTAMOUNT = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PREVIOUSSTARTAMOUNT)
        End Set
    End Property
    Public Property TT_PREVIOUSVALUE As String Implements IRepository.TT_PREVIOUSVALUE
        Get
            Return _TT_PREVIOUSVALUE
        End Get
        Set(ByVal Value As String)
            ' Only the current stored value takes part in the comparison and nothing older is
            ' kept, so restoring a value from two assignments ago counts as a change.
            If String.Equals(_TT_PREVIOUSVALUE, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PREVIOUSVALUE = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PREVIOUSVALUE)
        End Set
    End Property
    Public Property TT_PRICE As String Implements IRepository.TT_PRICE
        Get
            Return _TT_PRICE
        End Get
        Set(ByVal Value As String)
            ' Decimal separators are compared literally, so "1,50" and "1.50" are unequal, and
            ' replacing one with the other stores and notifies.
            If String.Equals(_TT_PRICE, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRICE = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRICE)
        End Set
    End Property
    Public Property TT_PRICECHANGE As String Implements IRepository.TT_PRICECHANGE
        Get
            Return _TT_PRICECHANGE
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PRICECHANGE, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRICECHANGE = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRICECHANGE)
        End Set
    End Property
    Public Property TT_PRICECHANGES As String Implements IRepository.TT_PRICECHANGES
        Get
            Return _TT_PRICECHANGES
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PRICECHANGES, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRICECHANGES = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRICECHANGES)
        End Set
    End Property
    Public Property TT_PRINT As String Implements IRepository.TT_PRINT
        Get
            Return _TT_PRINT
        End Get
        Set(ByVal Value As String)
            ' A setter that returns at the guard does not call OnPropertyChanged at all, so
            ' handlers never see an announcement for an assignment that changed nothing.
            If String.Equals(_TT_PRINT, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRINT = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRINT)
        End Set
    End Property
    Public Property TT_PRINTCONFIRMATION As String Implements IRepository.TT_PRINTCONFIRMATION
        Get
            Return _TT_PRINTCONFIRMATION
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PRINTCONFIRMATION, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRINTCONFIRMATION = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRINTCONFIRMATION)
        End Set
    End Property
    Public Property TT_PRINTERS As String Implements IRepository.TT_PRINTERS
        Get
            Return _TT_PRINTERS
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PRINTERS, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRINTERS = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRINTERS)
        End Set
    End Property
    Public Property TT_PRINTFISCALTICKET As String Implements IRepository.TT_PRINTFISCALTICKET
        Get
            Return _TT_PRINTFISCALTICKET
        End Get
        Set(ByVal Value As String)
            ' Because the compare ignores culture, text entered under one regional setting and
            ' read under another is judged by the same rule.
            If String.Equals(_TT_PRINTFISCALTICKET, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRINTFISCALTICKET = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRINTFISCALTICKET)
        End Set
    End Property
    Public Property TT_PRINTRECEIPT As String Implements IRepository.TT_PRINTRECEIPT
        Get
            Return _TT_PRINTRECEIPT
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PRINTRECEIPT, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRINTRECEIPT = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRINTRECEIPT)
        End Set
    End Property
    Public Property TT_PRINTSIGNATURESLIP As String Implements IRepository.TT_PRINTSIGNATURESLIP
        Get
            Return _TT_PRINTSIGNATURESLIP
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PRINTSIGNATURESLIP, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRINTSIGNATURESLIP = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRINTSIGNATURESLIP)
        End Set
    End Property
    Public Property TT_PRINTSTATUS As String Implements IRepository.TT_PRINTSTATUS
        Get
            Return _TT_PRINTSTATUS
        End Get
        Set(ByVal Value As String)
            ' Any text passes this point unaltered: no length limit, no character filter and no
            ' conversion is applied before the store.
            If String.Equals(_TT_PRINTSTATUS, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRINTSTATUS = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRINTSTATUS)
        End Set
    End Property
    Public Property TT_PRINTSUMMARY As String Implements IRepository.TT_PRINTSUMMARY
        Get
            Return _TT_PRINTSUMMARY
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PRINTSUMMARY, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PRINTSUMMARY = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PRINTSUMMARY)
        End Set
    End Property
    Public Property TT_PROCESSINGFEEMESSAGE As String Implements IRepository.TT_PROCESSINGFEEMESSAGE
        Get
            Return _TT_PROCESSINGFEEMESSAGE
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PROCESSINGFEEMESSAGE, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PROCESSINGFEEMESSAGE = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PROCESSINGFEEMESSAGE)
        End Set
    End Property
    Public Property TT_PROCESSTRANSACTION As String Implements IRepository.TT_PROCESSTRANSACTION
        Get
            Return _TT_PROCESSTRANSACTION
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PROCESSTRANSACTION, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PROCESSTRANSACTION = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PROCESSTRANSACTION)
        End Set
    End Property
    Public Property TT_PURCHASEDFROM As String Implements IRepository.TT_PURCHASEDFROM
        Get
            Return _TT_PURCHASEDFROM
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_PURCHASEDFROM, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_PURCHASEDFROM = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_PURCHASEDFROM)
        End Set
    End Property
    Public Property TT_QRCODE As String Implements IRepository.TT_QRCODE
        Get
            Return _TT_QRCODE
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_QRCODE, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_QRCODE = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_QRCODE)
        End Set
    End Property
    Public Property TT_QUANTITY As String Implements IRepository.TT_QUANTITY
        Get
            Return _TT_QUANTITY
        End Get
        Set(ByVal Value As String)
            ' Worked through for a count held as text: with the field at "2", assigning "2"
            ' returns without a store; assigning "3" stores it and notifies; assigning "3" again
            ' returns.
            If String.Equals(_TT_QUANTITY, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_QUANTITY = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_QUANTITY)
        End Set
    End Property
    Public Property TT_RATE As String Implements IRepository.TT_RATE
        Get
            Return _TT_RATE
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_RATE, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_RATE = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_RATE)
        End Set
    End Property
    Public Property TT_READYTIME As String Implements IRepository.TT_READYTIME
        Get
            Return _TT_READYTIME
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_READYTIME, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_READYTIME = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_READYTIME)
        End Set
    End Property
    Public Property TT_REASON As String Implements IRepository.TT_REASON
        Get
            Return _TT_REASON
        End Get
        Set(ByVal Value As String)
            ' A leading space makes " Damaged" unequal to "Damaged", so a value differing only in
            ' leading spacing is stored and notifies.
            If String.Equals(_TT_REASON, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_REASON = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_REASON)
        End Set
    End Property
    Public Property TT_REBOOTWINDOWS As String Implements IRepository.TT_REBOOTWINDOWS
        Get
            Return _TT_REBOOTWINDOWS
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_REBOOTWINDOWS, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_REBOOTWINDOWS = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_REBOOTWINDOWS)
        End Set
    End Property
    Public Property TT_RECALL As String Implements IRepository.TT_RECALL
        Get
            Return _TT_RECALL
        End Get
        Set(ByVal Value As String)
            ' Tabs and spaces are distinct characters, so text indented with a tab never equals
            ' the same text indented with spaces.
            If String.Equals(_TT_RECALL, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_RECALL = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_RECALL)
        End Set
    End Property
    Public Property TT_RECALLORDER As String Implements IRepository.TT_RECALLORDER
        Get
            Return _TT_RECALLORDER
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_RECALLORDER, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_RECALLORDER = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_RECALLORDER)
        End Set
    End Property
    Public Property TT_RECEIPT As String Implements IRepository.TT_RECEIPT
        Get
            Return _TT_RECEIPT
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_RECEIPT, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_RECEIPT = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_RECEIPT)
        End Set
    End Property
    Public Property TT_RECEIPTPRINTER As String Implements IRepository.TT_RECEIPTPRINTER
        Get
            Return _TT_RECEIPTPRINTER
        End Get
        Set(ByVal Value As String)
            ' Setting this property alone announces only its own name; observers of any other
            ' property receive nothing from this assignment.
            If String.Equals(_TT_RECEIPTPRINTER, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_RECEIPTPRINTER = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_RECEIPTPRINTER)
        End Set
    End Property
    Public Property TT_RECEIVED As String Implements IRepository.TT_RECEIVED
        Get
            Return _TT_RECEIVED
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_RECEIVED, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_RECEIVED = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_RECEIVED)
        End Set
    End Property
    Public Property TT_RECEIVEINVENTORY As String Implements IRepository.TT_RECEIVEINVENTORY
        Get
            Return _TT_RECEIVEINVENTORY
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_RECEIVEINVENTORY, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_RECEIVEINVENTORY = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_RECEIVEINVENTORY)
        End Set
    End Property
    Public Property TT_RECENTCALLS As String Implements IRepository.TT_RECENTCALLS
        Get
            Return _TT_RECENTCALLS
        End Get
        Set(ByVal Value As String)
            ' Ordinal equality also requires equal length, so a value that merely begins with the
            ' stored text, such as "Calls" against "Calls today", is a change.
            If String.Equals(_TT_RECENTCALLS, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_RECENTCALLS = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_RECENTCALLS)
        End Set
    End Property
    Public Property TT_RECIPES As String Implements IRepository.TT_RECIPES
        Get
            Return _TT_RECIPES
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_RECIPES, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_RECIPES = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_RECIPES)
        End Set
    End Property
    Public Property TT_RECIPIENT As String Implements IRepository.TT_RECIPIENT
        Get
            Return _TT_RECIPIENT
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_RECIPIENT, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_RECIPIENT = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_RECIPIENT)
        End Set
    End Property
    Public Property TT_REDEEMED As String Implements IRepository.TT_REDEEMED
        Get
            Return _TT_REDEEMED
        End Get
        Set(ByVal Value As String)
            ' Toggling between two values, such as "Yes" and "No", notifies on every toggle, since
            ' each assignment differs from what is stored at that moment.
            If String.Equals(_TT_REDEEMED, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_REDEEMED = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_REDEEMED)
        End Set
    End Property
    Public Property TT_REDEMPTIONHISTORY As String Implements IRepository.TT_REDEMPTIONHISTORY
        Get
            Return _TT_REDEMPTIONHISTORY
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_REDEMPTIONHISTORY, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_REDEMPTIONHISTORY = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_REDEMPTIONHISTORY)
        End Set
    End Property
    Public Property TT_REFRESH As String Implements IRepository.TT_REFRESH
        Get
            Return _TT_REFRESH
        End Get
        Set(ByVal Value As String)
            ' Assigning Nothing over non-empty text passes the guard, so the field becomes Nothing
            ' and readers of TT_REFRESH get Nothing back afterwards.
            If String.Equals(_TT_REFRESH, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_REFRESH = Value
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_REFRESH)
        End Set
    End Property
    Public Property TT_REFUND As String Implements IRepository.TT_REFUND
        Get
            Return _TT_REFUND
        End Get
        Set(ByVal Value As String)
            If String.Equals(_TT_REFUND, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_REFUND = Value
            ' The args member named TT_REFUND is passed here; keeping it matched to this property
            ' is what lets observers tell this change apart from TT_REFUNDCONFIRMATION.
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_REFUND)
        End Set
    End Property
    Public Property TT_REFUNDCONFIRMATION As String Implements IRepository.TT_REFUNDCONFIRMATION
        Get
            Return _TT_REFUNDCONFIRMATION
        End Get
        Set(ByVal Value As String)
            ' The last property in the block follows the same guard, store and notify order as
            ' every one before it, so a value equal to the stored one ends the call here.
            If String.Equals(_TT_REFUNDCONFIRMATION, Value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_REFUNDCONFIRMATION = Value
            ' As elsewhere, the store has already happened by the time this call runs, so the
            ' announced property and its current value agree when handlers read it.
            OnPropertyChanged(DalneTra.RepositoryPropertyChangedArgs.TT_REFUNDCONFIRMATION)
        End Set
    End Property
End Class
