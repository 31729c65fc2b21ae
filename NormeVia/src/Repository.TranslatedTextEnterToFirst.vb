' Stores a block of translated display strings on the partial Repository class. Each string is a
' String property that implements the IRepository member of the same name and is backed by a
' private field. Every setter runs the same steps: compare the incoming text ordinally with the
' stored text, stop if they match, otherwise store the new text and then call
' OnTranslatedTextChanged with the TranslatedTextProperty member of the same name. Getters only
' return the stored field, and no property in this file reads or writes another's field, so
' assignments may come in any order.
Imports LormeTia
Imports DalneTra
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Partial Public Class Repository
    Implements INotifyPropertyChanged, IRepository


    ''' <summary>
    ''' The comparison is ordinal and case-sensitive, so the stored text "Coins total" and the new
    ''' text "coins total" count as different, and the setter stores the new text and notifies.
    ''' </summary>
    Public Property TT_ENTERTHECOINSTOTAL() As String Implements IRepository.TT_ENTERTHECOINSTOTAL
        Get
            ' The getter only returns the field. It has no fallback text and raises no
            ' notification, so reading never changes state.
            Return _TT_ENTERTHECOINSTOTAL
        End Get
        Set(ByVal value As String)
            ' This guard exits before both the assignment and the notification. Setting "A", then
            ' "A", then "B" therefore produces two notifications, not three.
            If String.Equals(_TT_ENTERTHECOINSTOTAL, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHECOINSTOTAL = value
            ' The notification comes after the field is written, so a handler that reads
            ' TT_ENTERTHECOINSTOTAL back gets the new text, not the old one.
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHECOINSTOTAL)
        End Set
    End Property

    ''' <summary>
    ''' The TranslatedTextProperty member passed below must match this property. A mismatched member
    ''' would report that a different text changed while this one went unannounced.
    ''' </summary>
    Public Property TT_ENTERTHECURRENCYTOTAL() As String Implements IRepository.TT_ENTERTHECURRENCYTOTAL
        Get
            Return _TT_ENTERTHECURRENCYTOTAL
        End Get
        Set(ByVal value As String)
            ' String.Equals returns True for two Nothing references, so assigning Nothing to a
            ' field that already holds Nothing is skipped silently.
            If String.Equals(_TT_ENTERTHECURRENCYTOTAL, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHECURRENCYTOTAL = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHECURRENCYTOTAL)
        End Set
    End Property

    ''' <summary>
    ''' Nothing and an empty string are not equal under String.Equals. Going from Nothing to ""
    ''' therefore stores the empty string and raises one notification.
    ''' </summary>
    Public Property TT_ENTERTHECUSTOMERNAME() As String Implements IRepository.TT_ENTERTHECUSTOMERNAME
        Get
            Return _TT_ENTERTHECUSTOMERNAME
        End Get
        Set(ByVal value As String)
            ' The check compares character codes, so trailing whitespace is significant. Changing
            ' "Customer name" to "Customer name " counts as a change.
            If String.Equals(_TT_ENTERTHECUSTOMERNAME, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHECUSTOMERNAME = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHECUSTOMERNAME)
        End Set
    End Property

    ''' <summary>
    ''' The Implements clause binds this property to the IRepository member of the same name.
    ''' Renaming it here also requires renaming it in IRepository, or the class no longer satisfies
    ''' the interface.
    ''' </summary>
    Public Property TT_ENTERTHEEXIRATIONDATE() As String Implements IRepository.TT_ENTERTHEEXIRATIONDATE
        Get
            Return _TT_ENTERTHEEXIRATIONDATE
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEEXIRATIONDATE, value, StringComparison.Ordinal) Then Exit Property
            ' The setter applies no length or content check, so any string, including an empty
            ' one, is stored exactly as given.
            _TT_ENTERTHEEXIRATIONDATE = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEEXIRATIONDATE)
        End Set
    End Property

    ''' <summary>
    ''' An ordinal comparison gives the same result under any current culture. The change check
    ''' stays stable no matter which language's texts are being loaded.
    ''' </summary>
    Public Property TT_ENTERTHEGIFTCARDAMOUNT() As String Implements IRepository.TT_ENTERTHEGIFTCARDAMOUNT
        Get
            Return _TT_ENTERTHEGIFTCARDAMOUNT
        End Get
        Set(ByVal value As String)
            ' A precomposed accented letter and the same letter followed by a combining accent are
            ' different under ordinal comparison, so swapping one form for the other notifies.
            If String.Equals(_TT_ENTERTHEGIFTCARDAMOUNT, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEGIFTCARDAMOUNT = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEGIFTCARDAMOUNT)
        End Set
    End Property

    ''' <summary>
    ''' The setter does not raise PropertyChanged itself. Anything listeners receive for this text
    ''' goes through OnTranslatedTextChanged.
    ''' </summary>
    Public Property TT_ENTERTHEGIFTCARDIDORSWIPETHECARD() As String Implements IRepository.TT_ENTERTHEGIFTCARDIDORSWIPETHECARD
        Get
            Return _TT_ENTERTHEGIFTCARDIDORSWIPETHECARD
        End Get
        Set(ByVal value As String)
            ' Trace: the field holds "Swipe card", the value is "Swipe card". Equals returns True,
            ' Exit Property runs, and neither the field nor any listener is touched.
            If String.Equals(_TT_ENTERTHEGIFTCARDIDORSWIPETHECARD, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEGIFTCARDIDORSWIPETHECARD = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEGIFTCARDIDORSWIPETHECARD)
        End Set
    End Property

    ''' <summary>
    ''' Strings are immutable, so storing the caller's reference directly means a later change at
    ''' the caller cannot alter the text held here.
    ''' </summary>
    Public Property TT_ENTERTHEGIFTCARDNUMBER() As String Implements IRepository.TT_ENTERTHEGIFTCARDNUMBER
        Get
            Return _TT_ENTERTHEGIFTCARDNUMBER
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEGIFTCARDNUMBER, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEGIFTCARDNUMBER = value
            ' If a handler reacting to this call assigns the same text again, the guard returns at
            ' once. A different text would call OnTranslatedTextChanged again, nested inside the
            ' current call.
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEGIFTCARDNUMBER)
        End Set
    End Property

    ''' <summary>
    ''' To add another translated text, copy this whole pattern: field, ordinal guard, assignment,
    ''' then notification with its own TranslatedTextProperty member.
    ''' </summary>
    Public Property TT_ENTERTHEGIFTCERTIFICATEAMOUNT() As String Implements IRepository.TT_ENTERTHEGIFTCERTIFICATEAMOUNT
        Get
            Return _TT_ENTERTHEGIFTCERTIFICATEAMOUNT
        End Get
        Set(ByVal value As String)
            ' Without this guard, every assignment would notify, even one that reloads identical
            ' text. The guard keeps notifications limited to real changes.
            If String.Equals(_TT_ENTERTHEGIFTCERTIFICATEAMOUNT, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEGIFTCERTIFICATEAMOUNT = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEGIFTCERTIFICATEAMOUNT)
        End Set
    End Property

    ''' <summary>
    ''' Exit Property leaves only this setter. No other property's field or notification is affected
    ''' when the guard fires.
    ''' </summary>
    Public Property TT_ENTERTHEGIFTCERTIFICATEID() As String Implements IRepository.TT_ENTERTHEGIFTCERTIFICATEID
        Get
            Return _TT_ENTERTHEGIFTCERTIFICATEID
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEGIFTCERTIFICATEID, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEGIFTCERTIFICATEID = value
            ' This call receives only the enum member, not the old or new text. A handler that
            ' needs the value must read it back through the property.
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEGIFTCERTIFICATEID)
        End Set
    End Property

    ''' <summary>
    ''' Trace: the field holds "Gratuity", the value is "Tip". The ordinal compare is False, the
    ''' field becomes "Tip", and OnTranslatedTextChanged receives TT_ENTERTHEGRATUITY once.
    ''' </summary>
    Public Property TT_ENTERTHEGRATUITY() As String Implements IRepository.TT_ENTERTHEGRATUITY
        Get
            Return _TT_ENTERTHEGRATUITY
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEGRATUITY, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEGRATUITY = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEGRATUITY)
        End Set
    End Property

    ''' <summary>
    ''' This property is distinct from TT_ENTERTHEGRATUITY above. Each has its own field and enum
    ''' member, so changing one never notifies for the other.
    ''' </summary>
    Public Property TT_ENTERTHEGRATUITYAMOUNT() As String Implements IRepository.TT_ENTERTHEGRATUITYAMOUNT
        Get
            Return _TT_ENTERTHEGRATUITYAMOUNT
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEGRATUITYAMOUNT, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEGRATUITYAMOUNT = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEGRATUITYAMOUNT)
        End Set
    End Property

    ''' <summary>
    ''' The getter and setter touch only _TT_ENTERTHEITEMNAME. No other text in this file is derived
    ''' from or kept in sync with it.
    ''' </summary>
    Public Property TT_ENTERTHEITEMNAME() As String Implements IRepository.TT_ENTERTHEITEMNAME
        Get
            Return _TT_ENTERTHEITEMNAME
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEITEMNAME, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEITEMNAME = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEITEMNAME)
        End Set
    End Property

    ''' <summary>
    ''' VB identifiers are case-insensitive, so the mixed casing in this name has no effect on
    ''' binding to the field, the interface member or the enum member.
    ''' </summary>
    Public Property TT_ENTERTHELoyaltyCardIdORSWIPETHECARD() As String Implements IRepository.TT_ENTERTHELoyaltyCardIdORSWIPETHECARD
        Get
            Return _TT_ENTERTHELoyaltyCardIdORSWIPETHECARD
        End Get
        Set(ByVal value As String)
            ' The value is compared exactly as cased: "Loyalty Card ID" and "Loyalty card ID"
            ' differ here, even though the identifier casing does not matter.
            If String.Equals(_TT_ENTERTHELoyaltyCardIdORSWIPETHECARD, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHELoyaltyCardIdORSWIPETHECARD = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHELoyaltyCardIdORSWIPETHECARD)
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing over existing text is a change. Equals returns False, the field is cleared
    ''' to Nothing, and a notification follows.
    ''' </summary>
    Public Property TT_ENTERTHEMESSAGE() As String Implements IRepository.TT_ENTERTHEMESSAGE
        Get
            Return _TT_ENTERTHEMESSAGE
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEMESSAGE, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEMESSAGE = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEMESSAGE)
        End Set
    End Property

    ''' <summary>
    ''' Long texts cost no more to check than short ones when they differ early, because an ordinal
    ''' comparison stops at the first differing character.
    ''' </summary>
    Public Property TT_ENTERTHEMOBILEPHONENUMBERWITHAREACODETOSENDARECEIPTLINK() As String Implements IRepository.TT_ENTERTHEMOBILEPHONENUMBERWITHAREACODETOSENDARECEIPTLINK
        Get
            Return _TT_ENTERTHEMOBILEPHONENUMBERWITHAREACODETOSENDARECEIPTLINK
        End Get
        Set(ByVal value As String)
            ' Texts of different lengths are never equal, so extending this text by one character
            ' always passes the guard and notifies.
            If String.Equals(_TT_ENTERTHEMOBILEPHONENUMBERWITHAREACODETOSENDARECEIPTLINK, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEMOBILEPHONENUMBERWITHAREACODETOSENDARECEIPTLINK = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEMOBILEPHONENUMBERWITHAREACODETOSENDARECEIPTLINK)
        End Set
    End Property

    ''' <summary>
    ''' The text is stored, not parsed. Digits or placeholders inside it are left unchanged and are
    ''' not checked here.
    ''' </summary>
    Public Property TT_ENTERTHENUMBEROFADULTS() As String Implements IRepository.TT_ENTERTHENUMBEROFADULTS
        Get
            Return _TT_ENTERTHENUMBEROFADULTS
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHENUMBEROFADULTS, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHENUMBEROFADULTS = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHENUMBEROFADULTS)
        End Set
    End Property

    ''' <summary>
    ''' Setting this text to the value already held by TT_ENTERTHENUMBEROFADULTS is still a change
    ''' for this property, because each setter compares only against its own field.
    ''' </summary>
    Public Property TT_ENTERTHENUMBEROFCHILDREN() As String Implements IRepository.TT_ENTERTHENUMBEROFCHILDREN
        Get
            Return _TT_ENTERTHENUMBEROFCHILDREN
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHENUMBEROFCHILDREN, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHENUMBEROFCHILDREN = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHENUMBEROFCHILDREN)
        End Set
    End Property

    ''' <summary>
    ''' Trace: the field holds Nothing, the value is "Guests". Equals returns False, the field is
    ''' set, and TT_ENTERTHENUMBEROFGUESTS is reported once.
    ''' </summary>
    Public Property TT_ENTERTHENUMBEROFGUESTS() As String Implements IRepository.TT_ENTERTHENUMBEROFGUESTS
        Get
            Return _TT_ENTERTHENUMBEROFGUESTS
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHENUMBEROFGUESTS, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHENUMBEROFGUESTS = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHENUMBEROFGUESTS)
        End Set
    End Property

    ''' <summary>
    ''' Line breaks inside the text are compared like any other character, so "Order\r\nnotes" and
    ''' "Order\nnotes" are different texts.
    ''' </summary>
    Public Property TT_ENTERTHEORDERNOTES() As String Implements IRepository.TT_ENTERTHEORDERNOTES
        Get
            Return _TT_ENTERTHEORDERNOTES
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEORDERNOTES, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEORDERNOTES = value
            ' The assignment on the line above must stay before this call; swapping them would let
            ' handlers see the previous text.
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEORDERNOTES)
        End Set
    End Property

    ''' <summary>
    ''' The guard uses only the field and the incoming value, so it adds no per-call allocation.
    ''' </summary>
    Public Property TT_ENTERTHEORDERNUMBER() As String Implements IRepository.TT_ENTERTHEORDERNUMBER
        Get
            Return _TT_ENTERTHEORDERNUMBER
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEORDERNUMBER, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEORDERNUMBER = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEORDERNUMBER)
        End Set
    End Property

    ''' <summary>
    ''' Repeatedly assigning the same text during a reload is harmless: only the first assignment
    ''' that actually differs reaches OnTranslatedTextChanged.
    ''' </summary>
    Public Property TT_ENTERTHEPAGERID() As String Implements IRepository.TT_ENTERTHEPAGERID
        Get
            Return _TT_ENTERTHEPAGERID
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEPAGERID, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEPAGERID = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEPAGERID)
        End Set
    End Property

    ''' <summary>
    ''' The comparison does not trim the value, so a leading space in "Payment amount" is kept and
    ''' counts toward equality.
    ''' </summary>
    Public Property TT_ENTERTHEPAYMENTAMOUNT() As String Implements IRepository.TT_ENTERTHEPAYMENTAMOUNT
        Get
            Return _TT_ENTERTHEPAYMENTAMOUNT
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEPAYMENTAMOUNT, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEPAYMENTAMOUNT = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEPAYMENTAMOUNT)
        End Set
    End Property

    ''' <summary>
    ''' A percent sign or format marker in this text is plain data to the setter. No formatting is
    ''' applied when it is stored or returned.
    ''' </summary>
    Public Property TT_ENTERTHEPERCENTAGE() As String Implements IRepository.TT_ENTERTHEPERCENTAGE
        Get
            Return _TT_ENTERTHEPERCENTAGE
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEPERCENTAGE, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEPERCENTAGE = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEPERCENTAGE)
        End Set
    End Property

    ''' <summary>
    ''' Trace: the field holds "Phone", the value is "PHONE". The ordinal compare is False, so the
    ''' uppercase text replaces the stored text and notifies.
    ''' </summary>
    Public Property TT_ENTERTHEPHONENUMBER() As String Implements IRepository.TT_ENTERTHEPHONENUMBER
        Get
            Return _TT_ENTERTHEPHONENUMBER
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEPHONENUMBER, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEPHONENUMBER = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEPHONENUMBER)
        End Set
    End Property

    ''' <summary>
    ''' This setter and TT_ENTERTHEPRICEFOR below share no state, even though one name begins with
    ''' the other.
    ''' </summary>
    Public Property TT_ENTERTHEPRICE() As String Implements IRepository.TT_ENTERTHEPRICE
        Get
            Return _TT_ENTERTHEPRICE
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEPRICE, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEPRICE = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEPRICE)
        End Set
    End Property

    ''' <summary>
    ''' Trailing text appended by a caller, such as "Enter the price for" plus an item name, would
    ''' be stored whole. The setter does not combine texts.
    ''' </summary>
    Public Property TT_ENTERTHEPRICEFOR() As String Implements IRepository.TT_ENTERTHEPRICEFOR
        Get
            Return _TT_ENTERTHEPRICEFOR
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEPRICEFOR, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEPRICEFOR = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEPRICEFOR)
        End Set
    End Property

    ''' <summary>
    ''' The getter exposes exactly what the last successful setter call stored, including Nothing
    ''' when that was assigned.
    ''' </summary>
    Public Property TT_ENTERTHEPRICEFOREACHITEM() As String Implements IRepository.TT_ENTERTHEPRICEFOREACHITEM
        Get
            Return _TT_ENTERTHEPRICEFOREACHITEM
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEPRICEFOREACHITEM, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEPRICEFOREACHITEM = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEPRICEFOREACHITEM)
        End Set
    End Property

    ''' <summary>
    ''' Equality here is exact: "Ref #" versus "Ref #." differs by one character, so the guard lets
    ''' the assignment through.
    ''' </summary>
    Public Property TT_ENTERTHEREFERENCENUMBER() As String Implements IRepository.TT_ENTERTHEREFERENCENUMBER
        Get
            Return _TT_ENTERTHEREFERENCENUMBER
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEREFERENCENUMBER, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEREFERENCENUMBER = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEREFERENCENUMBER)
        End Set
    End Property

    ''' <summary>
    ''' Each property in this file has its own TranslatedTextProperty member. Reusing one member for
    ''' two properties would make their changes indistinguishable to OnTranslatedTextChanged.
    ''' </summary>
    Public Property TT_ENTERTHEROOMNUMBER() As String Implements IRepository.TT_ENTERTHEROOMNUMBER
        Get
            Return _TT_ENTERTHEROOMNUMBER
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEROOMNUMBER, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEROOMNUMBER = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEROOMNUMBER)
        End Set
    End Property

    ''' <summary>
    ''' The mixed-case tail of this name matches the enum member and interface member as written.
    ''' Case differences in identifiers would still bind, since VB ignores them.
    ''' </summary>
    Public Property TT_ENTERTHETransactionId() As String Implements IRepository.TT_ENTERTHETransactionId
        Get
            Return _TT_ENTERTHETransactionId
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHETransactionId, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHETransactionId = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHETransactionId)
        End Set
    End Property

    ''' <summary>
    ''' Trace: the value is the same string instance already stored. Equals returns True through its
    ''' reference check, and the setter exits.
    ''' </summary>
    Public Property TT_ENTERTHEVOICEAUTHORIZATIONCODE() As String Implements IRepository.TT_ENTERTHEVOICEAUTHORIZATIONCODE
        Get
            Return _TT_ENTERTHEVOICEAUTHORIZATIONCODE
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEVOICEAUTHORIZATIONCODE, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEVOICEAUTHORIZATIONCODE = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEVOICEAUTHORIZATIONCODE)
        End Set
    End Property

    ''' <summary>
    ''' No time value is involved; the text is only a string, and the setter does not convert or
    ''' validate it as a time.
    ''' </summary>
    Public Property TT_ENTERTHEWEBORDERREADYTIME() As String Implements IRepository.TT_ENTERTHEWEBORDERREADYTIME
        Get
            Return _TT_ENTERTHEWEBORDERREADYTIME
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEWEBORDERREADYTIME, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEWEBORDERREADYTIME = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEWEBORDERREADYTIME)
        End Set
    End Property

    ''' <summary>
    ''' Exiting early on equal text means a listener reacting to OnTranslatedTextChanged is never
    ''' woken for a no-op reload of this status text.
    ''' </summary>
    Public Property TT_ENTERTHEWEBORDERSTATUS() As String Implements IRepository.TT_ENTERTHEWEBORDERSTATUS
        Get
            Return _TT_ENTERTHEWEBORDERSTATUS
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTHEWEBORDERSTATUS, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTHEWEBORDERSTATUS = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTHEWEBORDERSTATUS)
        End Set
    End Property

    ''' <summary>
    ''' The numbers mentioned in this text's name play no part in the code. The setter stores
    ''' whatever wording it is given.
    ''' </summary>
    Public Property TT_ENTERTWOORMORECHARACTERSTOSEARCHBYNAMEORBARCODE() As String Implements IRepository.TT_ENTERTWOORMORECHARACTERSTOSEARCHBYNAMEORBARCODE
        Get
            Return _TT_ENTERTWOORMORECHARACTERSTOSEARCHBYNAMEORBARCODE
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERTWOORMORECHARACTERSTOSEARCHBYNAMEORBARCODE, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERTWOORMORECHARACTERSTOSEARCHBYNAMEORBARCODE = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERTWOORMORECHARACTERSTOSEARCHBYNAMEORBARCODE)
        End Set
    End Property

    ''' <summary>
    ''' This value is treated like every other text here: stored in a plain field, compared
    ''' ordinally and returned unchanged by the getter.
    ''' </summary>
    Public Property TT_ENTERYOURPASSWORD() As String Implements IRepository.TT_ENTERYOURPASSWORD
        Get
            Return _TT_ENTERYOURPASSWORD
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERYOURPASSWORD, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERYOURPASSWORD = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERYOURPASSWORD)
        End Set
    End Property

    ''' <summary>
    ''' Trace: the field holds "User name", the value is "Username". The lengths differ, Equals
    ''' returns False, and the new text is stored and reported.
    ''' </summary>
    Public Property TT_ENTERYOURUSERNAME() As String Implements IRepository.TT_ENTERYOURUSERNAME
        Get
            Return _TT_ENTERYOURUSERNAME
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ENTERYOURUSERNAME, value, StringComparison.Ordinal) Then Exit Property
            _TT_ENTERYOURUSERNAME = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ENTERYOURUSERNAME)
        End Set
    End Property

    ''' <summary>
    ''' Assigning an empty string over "Error" is a change and notifies. Assigning another empty
    ''' string after that is skipped.
    ''' </summary>
    Public Property TT_ERROR() As String Implements IRepository.TT_ERROR
        Get
            Return _TT_ERROR
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ERROR, value, StringComparison.Ordinal) Then Exit Property
            _TT_ERROR = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ERROR)
        End Set
    End Property

    ''' <summary>
    ''' Only this setter writes _TT_ERRORSAVINGORDER here. Setting TT_ERROR does not affect it, even
    ''' though the names share a prefix.
    ''' </summary>
    Public Property TT_ERRORSAVINGORDER() As String Implements IRepository.TT_ERRORSAVINGORDER
        Get
            Return _TT_ERRORSAVINGORDER
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_ERRORSAVINGORDER, value, StringComparison.Ordinal) Then Exit Property
            _TT_ERRORSAVINGORDER = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_ERRORSAVINGORDER)
        End Set
    End Property

    ''' <summary>
    ''' The text is returned as stored, with no substitution of values into it, so any placeholders
    ''' reach the caller unchanged.
    ''' </summary>
    Public Property TT_EVALMSG() As String Implements IRepository.TT_EVALMSG
        Get
            Return _TT_EVALMSG
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_EVALMSG, value, StringComparison.Ordinal) Then Exit Property
            _TT_EVALMSG = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_EVALMSG)
        End Set
    End Property

    ''' <summary>
    ''' The getter is side-effect free, so binding or polling this property repeatedly never causes
    ''' notifications.
    ''' </summary>
    Public Property TT_EVENTPRICING() As String Implements IRepository.TT_EVENTPRICING
        Get
            Return _TT_EVENTPRICING
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_EVENTPRICING, value, StringComparison.Ordinal) Then Exit Property
            _TT_EVENTPRICING = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_EVENTPRICING)
        End Set
    End Property

    ''' <summary>
    ''' Trace: the field holds "None selected", the value is "None Selected". The capital S differs
    ''' ordinally, so the field changes and a notification follows.
    ''' </summary>
    Public Property TT_EVENTPRICINGNONESELECTEDTEXT() As String Implements IRepository.TT_EVENTPRICINGNONESELECTEDTEXT
        Get
            Return _TT_EVENTPRICINGNONESELECTEDTEXT
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_EVENTPRICINGNONESELECTEDTEXT, value, StringComparison.Ordinal) Then Exit Property
            _TT_EVENTPRICINGNONESELECTEDTEXT = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_EVENTPRICINGNONESELECTEDTEXT)
        End Set
    End Property

    ''' <summary>
    ''' Setting a one-word text behaves exactly like a long one: one compare, then either exit or
    ''' one assignment plus one notification.
    ''' </summary>
    Public Property TT_EVERYONE() As String Implements IRepository.TT_EVERYONE
        Get
            Return _TT_EVERYONE
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_EVERYONE, value, StringComparison.Ordinal) Then Exit Property
            _TT_EVERYONE = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_EVERYONE)
        End Set
    End Property

    ''' <summary>
    ''' A value that differs only by a non-breaking space instead of a normal space counts as a
    ''' change, since the character codes differ.
    ''' </summary>
    Public Property TT_EXACTCHANGE() As String Implements IRepository.TT_EXACTCHANGE
        Get
            Return _TT_EXACTCHANGE
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_EXACTCHANGE, value, StringComparison.Ordinal) Then Exit Property
            _TT_EXACTCHANGE = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_EXACTCHANGE)
        End Set
    End Property

    ''' <summary>
    ''' The setter never throws for any string value. Nothing and empty strings are both accepted.
    ''' </summary>
    Public Property TT_EXCLUDEDISCOUNTS() As String Implements IRepository.TT_EXCLUDEDISCOUNTS
        Get
            Return _TT_EXCLUDEDISCOUNTS
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_EXCLUDEDISCOUNTS, value, StringComparison.Ordinal) Then Exit Property
            _TT_EXCLUDEDISCOUNTS = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_EXCLUDEDISCOUNTS)
        End Set
    End Property

    ''' <summary>
    ''' If OnTranslatedTextChanged throws, the new text has already been stored, because the
    ''' assignment happens first.
    ''' </summary>
    Public Property TT_EXISTINGORDERUPDATE() As String Implements IRepository.TT_EXISTINGORDERUPDATE
        Get
            Return _TT_EXISTINGORDERUPDATE
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_EXISTINGORDERUPDATE, value, StringComparison.Ordinal) Then Exit Property
            _TT_EXISTINGORDERUPDATE = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_EXISTINGORDERUPDATE)
        End Set
    End Property

    ''' <summary>
    ''' Reading this property before any assignment returns whatever the field already holds. The
    ''' getter supplies no default of its own.
    ''' </summary>
    Public Property TT_EXITDESIGNER() As String Implements IRepository.TT_EXITDESIGNER
        Get
            Return _TT_EXITDESIGNER
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_EXITDESIGNER, value, StringComparison.Ordinal) Then Exit Property
            _TT_EXITDESIGNER = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_EXITDESIGNER)
        End Set
    End Property

    ''' <summary>
    ''' This text and TT_EXPIRES below are independent: changing one leaves the other's field and
    ''' notifications untouched.
    ''' </summary>
    Public Property TT_EXPIRED() As String Implements IRepository.TT_EXPIRED
        Get
            Return _TT_EXPIRED
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_EXPIRED, value, StringComparison.Ordinal) Then Exit Property
            _TT_EXPIRED = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_EXPIRED)
        End Set
    End Property

    ''' <summary>
    ''' Trace: the field holds "Expires", and the same text is assigned twice. The first call
    ''' notifies only if it differed from the earlier value; the second always exits at the guard.
    ''' </summary>
    Public Property TT_EXPIRES() As String Implements IRepository.TT_EXPIRES
        Get
            Return _TT_EXPIRES
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_EXPIRES, value, StringComparison.Ordinal) Then Exit Property
            _TT_EXPIRES = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_EXPIRES)
        End Set
    End Property

    ''' <summary>
    ''' Each setter passes exactly one enum member, so a single assignment here produces at most one
    ''' call to OnTranslatedTextChanged.
    ''' </summary>
    Public Property TT_EXTENSION() As String Implements IRepository.TT_EXTENSION
        Get
            Return _TT_EXTENSION
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_EXTENSION, value, StringComparison.Ordinal) Then Exit Property
            _TT_EXTENSION = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_EXTENSION)
        End Set
    End Property

    ''' <summary>
    ''' Text loaded from any source passes through the same ordinal guard, so identical reloaded
    ''' text causes no notification.
    ''' </summary>
    Public Property TT_FAVORITES() As String Implements IRepository.TT_FAVORITES
        Get
            Return _TT_FAVORITES
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_FAVORITES, value, StringComparison.Ordinal) Then Exit Property
            _TT_FAVORITES = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_FAVORITES)
        End Set
    End Property

    ''' <summary>
    ''' The wording names several fields, but the setter treats it as one opaque string; nothing
    ''' here filters or splits it.
    ''' </summary>
    Public Property TT_FILTERBYNAMEADDRESSORPHONE() As String Implements IRepository.TT_FILTERBYNAMEADDRESSORPHONE
        Get
            Return _TT_FILTERBYNAMEADDRESSORPHONE
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_FILTERBYNAMEADDRESSORPHONE, value, StringComparison.Ordinal) Then Exit Property
            _TT_FILTERBYNAMEADDRESSORPHONE = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_FILTERBYNAMEADDRESSORPHONE)
        End Set
    End Property

    ''' <summary>
    ''' The setter applies no trimming or normalisation, so equal-looking texts in different Unicode
    ''' forms are kept as separate values.
    ''' </summary>
    Public Property TT_FINGERPRINT() As String Implements IRepository.TT_FINGERPRINT
        Get
            Return _TT_FINGERPRINT
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_FINGERPRINT, value, StringComparison.Ordinal) Then Exit Property
            _TT_FINGERPRINT = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_FINGERPRINT)
        End Set
    End Property

    ''' <summary>
    ''' Trace: the field holds "Finished", the value is "Done". Equals returns False, the field
    ''' becomes "Done", and TT_FINISHED is reported once.
    ''' </summary>
    Public Property TT_FINISHED() As String Implements IRepository.TT_FINISHED
        Get
            Return _TT_FINISHED
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_FINISHED, value, StringComparison.Ordinal) Then Exit Property
            _TT_FINISHED = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_FINISHED)
        End Set
    End Property

    ''' <summary>
    ''' The stored reference is returned directly, so two reads without an assignment in between
    ''' return the same string instance.
    ''' </summary>
    Public Property TT_FIRSTNAME() As String Implements IRepository.TT_FIRSTNAME
        Get
            Return _TT_FIRSTNAME
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_FIRSTNAME, value, StringComparison.Ordinal) Then Exit Property
            _TT_FIRSTNAME = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_FIRSTNAME)
        End Set
    End Property

    ''' <summary>
    ''' This setter follows the same compare, exit, assign, notify order as the others here, so the
    ''' guard and the ordering rules stated above apply to it too.
    ''' </summary>
    Public Property TT_FIRSTORDER() As String Implements IRepository.TT_FIRSTORDER
        Get
            Return _TT_FIRSTORDER
        End Get
        Set(ByVal value As String)
            If String.Equals(_TT_FIRSTORDER, value, StringComparison.Ordinal) Then Exit Property
            _TT_FIRSTORDER = value
            OnTranslatedTextChanged(TranslatedTextProperty.TT_FIRSTORDER)
        End Set
    End Property

End Class
