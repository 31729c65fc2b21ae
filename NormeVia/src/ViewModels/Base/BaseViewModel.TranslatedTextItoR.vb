' Gives the abstract base view model a run of read-only String properties, each returning the
' Dataservice member of the same name, so page bindings can reach those texts through whatever
' view model is their binding context. The class derives from ObservableObject in
' CommunityToolkit.Mvvm, which supplies PropertyChanged and a protected OnPropertyChanged; the
' Imports lets the Inherits clause name it unqualified. Control runs one way: a binding asks for a
' property by name, the getter reads Dataservice, and the text goes straight back. No state is
' kept and no call order is needed; the only links are names, to bindings on one side and
' Dataservice members on the other.
Imports CommunityToolkit.Mvvm.ComponentModel
Namespace ViewModels.Base
Partial Public MustInherit Class BaseViewModel
    Inherits ObservableObject

    ''' <summary>
    ''' Read-only pass-throughs to Dataservice give every derived view model the same set of texts
    ''' under fixed names. A page can therefore bind to any of them, whatever concrete view model
    ''' sits behind it. Each property name is a binding path. Renaming, removing or recasing one
    ''' still compiles in VB, but a binding that names the old property fails without an exception
    ''' and its label shows no text. Nothing in this file raises PropertyChanged. A bound label
    ''' keeps the value it read when the binding was applied, and reads again only when a change
    ''' notification arrives for that name or for all properties. There is no setter, so a TwoWay
    ''' binding on these has nothing to write back to.
    ''' </summary>
    Public ReadOnly Property TT_INUSE As String
        Get
            ' The getter reads Dataservice on every call and keeps no copy of its own. If the
            ' value there changes, the next read returns the new text. Every other getter in this
            ' file follows the same pattern, so none of them caches anything.
            Return Dataservice.TT_INUSE
        End Get
    End Property

    ''' <summary>
    ''' TT_INVALID is the start of the three names after it. A binding that drops the tail of
    ''' TT_INVALIDPHONE still resolves, lands on TT_INVALID and shows a real but different text, so
    ''' this kind of slip leaves no blank label to notice.
    ''' </summary>
    Public ReadOnly Property TT_INVALID As String
        Get
            ' If Dataservice loses or renames this member, this line stops compiling. That error
            ' is the only automatic check that the two names agree; the page side of the name gets
            ' no such check.
            Return Dataservice.TT_INVALID
        End Get
    End Property

    Public ReadOnly Property TT_INVALIDADDRESS As String
        Get
            Return Dataservice.TT_INVALIDADDRESS
        End Get
    End Property

    Public ReadOnly Property TT_INVALIDPHONE As String
        Get
            Return Dataservice.TT_INVALIDPHONE
        End Get
    End Property

    Public ReadOnly Property TT_INVALIDPLU As String
        Get
            Return Dataservice.TT_INVALIDPLU
        End Get
    End Property

    Public ReadOnly Property TT_INVENTORY As String
        Get
            Return Dataservice.TT_INVENTORY
        End Get
    End Property

    ''' <summary>
    ''' The name mentions a count, but the property is typed String like every member here, so a
    ''' page receives text to display, not a number it can add to or compare against.
    ''' </summary>
    Public ReadOnly Property TT_INVENTORYCOUNT As String
        Get
            Return Dataservice.TT_INVENTORYCOUNT
        End Get
    End Property

    Public ReadOnly Property TT_INVENTORYSHRINKAGE As String
        Get
            Return Dataservice.TT_INVENTORYSHRINKAGE
        End Get
    End Property

    Public ReadOnly Property TT_INVENTORYISRECALCULATED As String
        Get
            Return Dataservice.TT_INVENTORYISRECALCULATED
        End Get
    End Property

    Public ReadOnly Property TT_INVENTORYUSAGE As String
        Get
            Return Dataservice.TT_INVENTORYUSAGE
        End Get
    End Property

    Public ReadOnly Property TT_ISSUED As String
        Get
            Return Dataservice.TT_ISSUED
        End Get
    End Property

    Public ReadOnly Property TT_ITEMNAME As String
        Get
            Return Dataservice.TT_ITEMNAME
        End Get
    End Property

    Public ReadOnly Property TT_ITEMNAMECONTAINS As String
        Get
            Return Dataservice.TT_ITEMNAMECONTAINS
        End Get
    End Property

    Public ReadOnly Property TT_ITEMNOTES As String
        Get
            Return Dataservice.TT_ITEMNOTES
        End Get
    End Property

    Public ReadOnly Property TT_ITEMOUTOFSTOCK As String
        Get
            Return Dataservice.TT_ITEMOUTOFSTOCK
        End Get
    End Property

    Public ReadOnly Property TT_ITEMPLUSTARTSWITH As String
        Get
            Return Dataservice.TT_ITEMPLUSTARTSWITH
        End Get
    End Property

    Public ReadOnly Property TT_ITEMPRICE As String
        Get
            Return Dataservice.TT_ITEMPRICE
        End Get
    End Property

    Public ReadOnly Property TT_ITEMQUANTITYERROR As String
        Get
            Return Dataservice.TT_ITEMQUANTITYERROR
        End Get
    End Property

    Public ReadOnly Property TT_ITEMSALESREPORT As String
        Get
            Return Dataservice.TT_ITEMSALESREPORT
        End Get
    End Property

    Public ReadOnly Property TT_ITEMSKUSTARTSWITH As String
        Get
            Return Dataservice.TT_ITEMSKUSTARTSWITH
        End Get
    End Property

    Public ReadOnly Property TT_JOBTYPE As String
        Get
            Return Dataservice.TT_JOBTYPE
        End Get
    End Property

    ''' <summary>
    ''' The underscore between KEYBOARD and ENTRY is part of the binding path, so a page that writes
    ''' TT_KEYBOARDENTRY resolves to nothing. TT_KEYEDENTRY just below is a separate property over a
    ''' separate Dataservice member, so the two texts can differ even if their names read alike.
    ''' </summary>
    Public ReadOnly Property TT_KEYBOARD_ENTRY As String
        Get
            Return Dataservice.TT_KEYBOARD_ENTRY
        End Get
    End Property

    Public ReadOnly Property TT_KEYEDENTRY As String
        Get
            Return Dataservice.TT_KEYEDENTRY
        End Get
    End Property

    Public ReadOnly Property TT_LANDLINE As String
        Get
            Return Dataservice.TT_LANDLINE
        End Get
    End Property

    Public ReadOnly Property TT_LASTBARCODESCANNED As String
        Get
            Return Dataservice.TT_LASTBARCODESCANNED
        End Get
    End Property

    Public ReadOnly Property TT_LASTENDOFDAY As String
        Get
            Return Dataservice.TT_LASTENDOFDAY
        End Get
    End Property

    Public ReadOnly Property TT_LASTNAME As String
        Get
            Return Dataservice.TT_LASTNAME
        End Get
    End Property

    Public ReadOnly Property TT_LASTORDER As String
        Get
            Return Dataservice.TT_LASTORDER
        End Get
    End Property

    Public ReadOnly Property TT_LASTRESET As String
        Get
            Return Dataservice.TT_LASTRESET
        End Get
    End Property

    Public ReadOnly Property TT_LASTUPDATED As String
        Get
            Return Dataservice.TT_LASTUPDATED
        End Get
    End Property

    Public ReadOnly Property TT_LASTUSED As String
        Get
            Return Dataservice.TT_LASTUSED
        End Get
    End Property

    ''' <summary>
    ''' TT_LATE and the TT_Later property further down are different members. A page that writes
    ''' TT_LATER matches neither, because the binding lookup keeps case, even though VB code inside
    ''' this class treats TT_LATER and TT_Later as one name.
    ''' </summary>
    Public ReadOnly Property TT_LATE As String
        Get
            Return Dataservice.TT_LATE
        End Get
    End Property

    ''' <summary>
    ''' Xamarin.Forms resolves binding paths by exact, case-sensitive name, so the casing of
    ''' TT_Later is part of its contract with the pages. VB ignores case, so a TT_LATER declared in
    ''' any part of this partial class would collide with this member at compile time.
    ''' </summary>
    Public ReadOnly Property TT_Later As String
        Get
            ' VB resolves Dataservice.TT_Later without regard to case, so this line compiles
            ' whether Dataservice declares TT_Later or TT_LATER. Only the casing of the property
            ' declared above is visible to pages; the casing written on this line makes no
            ' difference to them.
            Return Dataservice.TT_Later
        End Get
    End Property

    Public ReadOnly Property TT_LEFTONTAB As String
        Get
            Return Dataservice.TT_LEFTONTAB
        End Get
    End Property

    Public ReadOnly Property TT_LICENSE As String
        Get
            Return Dataservice.TT_LICENSE
        End Get
    End Property

    Public ReadOnly Property TT_LICENSESTATUS As String
        Get
            Return Dataservice.TT_LICENSESTATUS
        End Get
    End Property

    ''' <summary>
    ''' The name speaks of a background, yet the value is a String read from Dataservice like the
    ''' rest, so a binding gets text, not a colour value. TT_NEWORDERBUTTONSBACKGROUND and
    ''' TT_POSITIONPIXELS further down are the same: plain text, with no conversion done in this
    ''' class.
    ''' </summary>
    Public ReadOnly Property TT_LIGHTBACKGROUND As String
        Get
            Return Dataservice.TT_LIGHTBACKGROUND
        End Get
    End Property

    Public ReadOnly Property TT_LIMIT As String
        Get
            Return Dataservice.TT_LIMIT
        End Get
    End Property

    ''' <summary>
    ''' TT_LINEITEMDISCOUNT and TT_LINEITEMDISCOUNTS read two separate Dataservice members. Editing
    ''' the text behind one leaves the other unchanged, and a page must name the exact form,
    ''' singular or plural, that it wants to show.
    ''' </summary>
    Public ReadOnly Property TT_LINEITEMDISCOUNT As String
        Get
            Return Dataservice.TT_LINEITEMDISCOUNT
        End Get
    End Property

    Public ReadOnly Property TT_LINEITEMDISCOUNTS As String
        Get
            Return Dataservice.TT_LINEITEMDISCOUNTS
        End Get
    End Property

    Public ReadOnly Property TT_LOCATE As String
        Get
            Return Dataservice.TT_LOCATE
        End Get
    End Property

    Public ReadOnly Property TT_LOCATIONNAME As String
        Get
            Return Dataservice.TT_LOCATIONNAME
        End Get
    End Property

    Public ReadOnly Property TT_LOG As String
        Get
            Return Dataservice.TT_LOG
        End Get
    End Property

    Public ReadOnly Property TT_LOGIN As String
        Get
            Return Dataservice.TT_LOGIN
        End Get
    End Property

    ''' <summary>
    ''' TT_LOGINID, TT_LOGIN above and TT_PINLOGIN further on are three unrelated binding paths.
    ''' Sharing part of a name counts for nothing; a binding has to spell the whole member.
    ''' </summary>
    Public ReadOnly Property TT_LOGINID As String
        Get
            Return Dataservice.TT_LOGINID
        End Get
    End Property

    Public ReadOnly Property TT_LOGOUT As String
        Get
            Return Dataservice.TT_LOGOUT
        End Get
    End Property

    Public ReadOnly Property TT_LOGOUTCONFIRMATION As String
        Get
            Return Dataservice.TT_LOGOUTCONFIRMATION
        End Get
    End Property

    Public ReadOnly Property TT_LOOKUP As String
        Get
            Return Dataservice.TT_LOOKUP
        End Get
    End Property

    Public ReadOnly Property TT_LOWINVENTORYACTUAL As String
        Get
            Return Dataservice.TT_LOWINVENTORYACTUAL
        End Get
    End Property

    Public ReadOnly Property TT_LOWINVENTORYESTIMATE As String
        Get
            Return Dataservice.TT_LOWINVENTORYESTIMATE
        End Get
    End Property

    Public ReadOnly Property TT_LOYALTY As String
        Get
            Return Dataservice.TT_LOYALTY
        End Get
    End Property

    Public ReadOnly Property TT_LOYALTYCARD As String
        Get
            Return Dataservice.TT_LOYALTYCARD
        End Get
    End Property

    Public ReadOnly Property TT_LOYALTYCARDOUTOFFUNDS As String
        Get
            Return Dataservice.TT_LOYALTYCARDOUTOFFUNDS
        End Get
    End Property

    Public ReadOnly Property TT_LOYALTYCARDSUMMARY As String
        Get
            Return Dataservice.TT_LOYALTYCARDSUMMARY
        End Get
    End Property

    ''' <summary>
    ''' A derived view model that declares its own member named TT_MANAGER, in any casing, hides
    ''' this property rather than replacing it, since none of these properties is Overridable. VB
    ''' reports a warning unless Shadows is written, and code calling through a BaseViewModel
    ''' reference still reaches this getter.
    ''' </summary>
    Public ReadOnly Property TT_MANAGER As String
        Get
            Return Dataservice.TT_MANAGER
        End Get
    End Property

    Public ReadOnly Property TT_MANAGETABLES As String
        Get
            Return Dataservice.TT_MANAGETABLES
        End Get
    End Property

    ''' <summary>
    ''' TT_MANDATORYGRATUITIES and TT_MANDATORYTIPS, like TT_NONCASHGRATUITIES and TT_NONCASHTIPS
    ''' below, are pairs over separate Dataservice members, so a change to the wording behind one
    ''' never reaches the other.
    ''' </summary>
    Public ReadOnly Property TT_MANDATORYGRATUITIES As String
        Get
            Return Dataservice.TT_MANDATORYGRATUITIES
        End Get
    End Property

    Public ReadOnly Property TT_MANDATORYMODIFIERNOTSELECTED As String
        Get
            Return Dataservice.TT_MANDATORYMODIFIERNOTSELECTED
        End Get
    End Property

    Public ReadOnly Property TT_MANDATORYTIPS As String
        Get
            Return Dataservice.TT_MANDATORYTIPS
        End Get
    End Property

    ''' <summary>
    ''' Four manual-entry texts follow, each a plain read with no fallback between them. When
    ''' Dataservice.TT_MANUALCREDITCARDENTRY holds Nothing, that getter hands Nothing to the binding
    ''' and Xamarin.Forms shows an empty label; it does not substitute TT_MANUALCARDENTRY or the
    ''' shorter TT_MANUALENTRY.
    ''' </summary>
    Public ReadOnly Property TT_MANUALCARDENTRY As String
        Get
            Return Dataservice.TT_MANUALCARDENTRY
        End Get
    End Property

    Public ReadOnly Property TT_MANUALCREDITCARDENTRY As String
        Get
            Return Dataservice.TT_MANUALCREDITCARDENTRY
        End Get
    End Property

    Public ReadOnly Property TT_MANUALENTRY As String
        Get
            Return Dataservice.TT_MANUALENTRY
        End Get
    End Property

    Public ReadOnly Property TT_MANUALWEIGHTENTRY As String
        Get
            Return Dataservice.TT_MANUALWEIGHTENTRY
        End Get
    End Property

    Public ReadOnly Property TT_MAP As String
        Get
            Return Dataservice.TT_MAP
        End Get
    End Property

    Public ReadOnly Property TT_MAXIMUMAMOUNT As String
        Get
            Return Dataservice.TT_MAXIMUMAMOUNT
        End Get
    End Property

    Public ReadOnly Property TT_MENUITEMCOUNTERS As String
        Get
            Return Dataservice.TT_MENUITEMCOUNTERS
        End Get
    End Property

    Public ReadOnly Property TT_MENUITEMCOUNTERSDESCRIPTION As String
        Get
            Return Dataservice.TT_MENUITEMCOUNTERSDESCRIPTION
        End Get
    End Property

    Public ReadOnly Property TT_MESSAGE As String
        Get
            Return Dataservice.TT_MESSAGE
        End Get
    End Property

    Public ReadOnly Property TT_MESSAGES As String
        Get
            Return Dataservice.TT_MESSAGES
        End Get
    End Property

    Public ReadOnly Property TT_MINIMUMAGEREQUIRED As String
        Get
            Return Dataservice.TT_MINIMUMAGEREQUIRED
        End Get
    End Property

    Public ReadOnly Property TT_MINIMUMCASHTIPSDECLARATION As String
        Get
            Return Dataservice.TT_MINIMUMCASHTIPSDECLARATION
        End Get
    End Property

    Public ReadOnly Property TT_MINIMUMGUESTS As String
        Get
            Return Dataservice.TT_MINIMUMGUESTS
        End Get
    End Property

    ''' <summary>
    ''' Though the name mentions a minimum length, the getter returns the Dataservice value as a
    ''' String and parses nothing. Code that needs a number from it would have to convert whatever
    ''' text Dataservice holds, and this class offers no numeric form of it.
    ''' </summary>
    Public ReadOnly Property TT_MINIMUMPHONENUMBERLENGTH As String
        Get
            Return Dataservice.TT_MINIMUMPHONENUMBERLENGTH
        End Get
    End Property

    Public ReadOnly Property TT_MINIMUMTIPSDECLARATION As String
        Get
            Return Dataservice.TT_MINIMUMTIPSDECLARATION
        End Get
    End Property

    Public ReadOnly Property TT_MINIREPORTS As String
        Get
            Return Dataservice.TT_MINIREPORTS
        End Get
    End Property

    Public ReadOnly Property TT_MINUTES As String
        Get
            Return Dataservice.TT_MINUTES
        End Get
    End Property

    Public ReadOnly Property TT_MISC As String
        Get
            Return Dataservice.TT_MISC
        End Get
    End Property

    Public ReadOnly Property TT_MISCITEM As String
        Get
            Return Dataservice.TT_MISCITEM
        End Get
    End Property

    Public ReadOnly Property TT_MISCMODIFIER As String
        Get
            Return Dataservice.TT_MISCMODIFIER
        End Get
    End Property

    Public ReadOnly Property TT_MOBILEDEVICES As String
        Get
            Return Dataservice.TT_MOBILEDEVICES
        End Get
    End Property

    Public ReadOnly Property TT_MOBILEPHONE As String
        Get
            Return Dataservice.TT_MOBILEPHONE
        End Get
    End Property

    Public ReadOnly Property TT_MODERATE As String
        Get
            Return Dataservice.TT_MODERATE
        End Get
    End Property

    Public ReadOnly Property TT_MODIFIER As String
        Get
            Return Dataservice.TT_MODIFIER
        End Get
    End Property

    ''' <summary>
    ''' Same rule as TT_Later: pages must spell TT_My with this casing. A TT_MY cannot exist beside
    ''' it as a second member.
    ''' </summary>
    Public ReadOnly Property TT_My As String
        Get
            Return Dataservice.TT_My
        End Get
    End Property

    Public ReadOnly Property TT_MYORDERS As String
        Get
            Return Dataservice.TT_MYORDERS
        End Get
    End Property

    ''' <summary>
    ''' Texts reach a page only when a binding reads them. After Dataservice switches to other
    ''' texts, a view model can make every binding here read again by raising PropertyChanged with
    ''' an empty or Nothing name, for example OnPropertyChanged(String.Empty) from ObservableObject.
    ''' Calling OnPropertyChanged() with no argument does not do that, because CallerMemberName
    ''' fills in the name of the calling member instead.
    ''' </summary>
    Public ReadOnly Property TT_NAME As String
        Get
            Return Dataservice.TT_NAME
        End Get
    End Property

    ''' <summary>
    ''' Here an underscore sits before CONTAINS, while TT_ITEMNAMECONTAINS above has none. Both
    ''' spellings live side by side in this class, so each binding has to copy the exact spelling of
    ''' its own member rather than follow a pattern.
    ''' </summary>
    Public ReadOnly Property TT_NAME_CONTAINS As String
        Get
            Return Dataservice.TT_NAME_CONTAINS
        End Get
    End Property

    Public ReadOnly Property TT_NAMEORADDRESS As String
        Get
            Return Dataservice.TT_NAMEORADDRESS
        End Get
    End Property

    Public ReadOnly Property TT_NEVER As String
        Get
            Return Dataservice.TT_NEVER
        End Get
    End Property

    Public ReadOnly Property TT_NEW As String
        Get
            Return Dataservice.TT_NEW
        End Get
    End Property

    Public ReadOnly Property TT_NEWADDRESS As String
        Get
            Return Dataservice.TT_NEWADDRESS
        End Get
    End Property

    Public ReadOnly Property TT_NEWADDRESSCONFIRM As String
        Get
            Return Dataservice.TT_NEWADDRESSCONFIRM
        End Get
    End Property

    Public ReadOnly Property TT_NEWCUSTOMER As String
        Get
            Return Dataservice.TT_NEWCUSTOMER
        End Get
    End Property

    Public ReadOnly Property TT_NEWCUSTOMERLOCATION As String
        Get
            Return Dataservice.TT_NEWCUSTOMERLOCATION
        End Get
    End Property

    Public ReadOnly Property TT_NEWDELIVERY As String
        Get
            Return Dataservice.TT_NEWDELIVERY
        End Get
    End Property

    Public ReadOnly Property TT_NEWITEM As String
        Get
            Return Dataservice.TT_NEWITEM
        End Get
    End Property

    Public ReadOnly Property TT_NEWMESSAGE As String
        Get
            Return Dataservice.TT_NEWMESSAGE
        End Get
    End Property

    Public ReadOnly Property TT_NEWORDER As String
        Get
            Return Dataservice.TT_NEWORDER
        End Get
    End Property

    Public ReadOnly Property TT_NEWORDERASSIGNLOYALTYCARD As String
        Get
            Return Dataservice.TT_NEWORDERASSIGNLOYALTYCARD
        End Get
    End Property

    Public ReadOnly Property TT_NEWORDERBUTTONS As String
        Get
            Return Dataservice.TT_NEWORDERBUTTONS
        End Get
    End Property

    Public ReadOnly Property TT_NEWORDERBUTTONSBACKGROUND As String
        Get
            Return Dataservice.TT_NEWORDERBUTTONSBACKGROUND
        End Get
    End Property

    Public ReadOnly Property TT_NEWQUANTITY As String
        Get
            Return Dataservice.TT_NEWQUANTITY
        End Get
    End Property

    Public ReadOnly Property TT_NEWRESERVATION As String
        Get
            Return Dataservice.TT_NEWRESERVATION
        End Get
    End Property

    Public ReadOnly Property TT_NEWWAITINGLISTENTRY As String
        Get
            Return Dataservice.TT_NEWWAITINGLISTENTRY
        End Get
    End Property

    Public ReadOnly Property TT_NEXT As String
        Get
            Return Dataservice.TT_NEXT
        End Get
    End Property

    Public ReadOnly Property TT_NO As String
        Get
            Return Dataservice.TT_NO
        End Get
    End Property

    Public ReadOnly Property TT_NOBALANCEDUE As String
        Get
            Return Dataservice.TT_NOBALANCEDUE
        End Get
    End Property

    Public ReadOnly Property TT_NOCHANGEDUE As String
        Get
            Return Dataservice.TT_NOCHANGEDUE
        End Get
    End Property

    Public ReadOnly Property TT_NOCUSTOMERASSIGNED As String
        Get
            Return Dataservice.TT_NOCUSTOMERASSIGNED
        End Get
    End Property

    Public ReadOnly Property TT_NODEVICEHISTORYFOUND As String
        Get
            Return Dataservice.TT_NODEVICEHISTORYFOUND
        End Get
    End Property

    Public ReadOnly Property TT_NOJOBSASSIGNED As String
        Get
            Return Dataservice.TT_NOJOBSASSIGNED
        End Get
    End Property

    Public ReadOnly Property TT_NOLINEITEMDISCOUNTSETFOR As String
        Get
            Return Dataservice.TT_NOLINEITEMDISCOUNTSETFOR
        End Get
    End Property

    Public ReadOnly Property TT_NOLOYALTYCARD As String
        Get
            Return Dataservice.TT_NOLOYALTYCARD
        End Get
    End Property

    Public ReadOnly Property TT_NONCASHGRATUITIES As String
        Get
            Return Dataservice.TT_NONCASHGRATUITIES
        End Get
    End Property

    Public ReadOnly Property TT_NONCASHTIPS As String
        Get
            Return Dataservice.TT_NONCASHTIPS
        End Get
    End Property

    Public ReadOnly Property TT_NONCASHTIPSDETAIL As String
        Get
            Return Dataservice.TT_NONCASHTIPSDETAIL
        End Get
    End Property

    Public ReadOnly Property TT_NONCASHTIPSREPORT As String
        Get
            Return Dataservice.TT_NONCASHTIPSREPORT
        End Get
    End Property

    Public ReadOnly Property TT_NORECEIPT As String
        Get
            Return Dataservice.TT_NORECEIPT
        End Get
    End Property

    Public ReadOnly Property TT_NORECORDS As String
        Get
            Return Dataservice.TT_NORECORDS
        End Get
    End Property

    Public ReadOnly Property TT_NOREGISTEREDDEVICESDEFINED As String
        Get
            Return Dataservice.TT_NOREGISTEREDDEVICESDEFINED
        End Get
    End Property

    Public ReadOnly Property TT_NOREWARDSCARD As String
        Get
            Return Dataservice.TT_NOREWARDSCARD
        End Get
    End Property

    Public ReadOnly Property TT_NOSALE As String
        Get
            Return Dataservice.TT_NOSALE
        End Get
    End Property

    Public ReadOnly Property TT_NOSHOW As String
        Get
            Return Dataservice.TT_NOSHOW
        End Get
    End Property

    Public ReadOnly Property TT_NOTCLOCKEDIN As String
        Get
            Return Dataservice.TT_NOTCLOCKEDIN
        End Get
    End Property

    Public ReadOnly Property TT_NOTE As String
        Get
            Return Dataservice.TT_NOTE
        End Get
    End Property

    Public ReadOnly Property TT_NOTES As String
        Get
            Return Dataservice.TT_NOTES
        End Get
    End Property

    Public ReadOnly Property TT_NOTIP As String
        Get
            Return Dataservice.TT_NOTIP
        End Get
    End Property

    Public ReadOnly Property TT_NOTIPADDED As String
        Get
            Return Dataservice.TT_NOTIPADDED
        End Get
    End Property

    Public ReadOnly Property TT_NOTVOIDSALEPRESSADDBUTTON As String
        Get
            Return Dataservice.TT_NOTVOIDSALEPRESSADDBUTTON
        End Get
    End Property

    ''' <summary>
    ''' Changing TT_Now to TT_NOW still compiles, because VB callers match names without regard to
    ''' case. Any binding written as TT_Now would then find nothing.
    ''' </summary>
    Public ReadOnly Property TT_Now As String
        Get
            Return Dataservice.TT_Now
        End Get
    End Property

    Public ReadOnly Property TT_NUMBER As String
        Get
            Return Dataservice.TT_NUMBER
        End Get
    End Property

    Public ReadOnly Property TT_OCCASION As String
        Get
            Return Dataservice.TT_OCCASION
        End Get
    End Property

    Public ReadOnly Property TT_OF As String
        Get
            Return Dataservice.TT_OF
        End Get
    End Property

    Public ReadOnly Property TT_OK As String
        Get
            Return Dataservice.TT_OK
        End Get
    End Property

    Public ReadOnly Property TT_ONETIMEDISCOUNT As String
        Get
            Return Dataservice.TT_ONETIMEDISCOUNT
        End Get
    End Property

    ''' <summary>
    ''' TT_ONETIMEPRICECHANGEFOR, like TT_NOLINEITEMDISCOUNTSETFOR earlier, is returned as the bare
    ''' Dataservice text. The getter appends no item name or value, so anything meant to follow the
    ''' text has to be placed beside it by the page.
    ''' </summary>
    Public ReadOnly Property TT_ONETIMEPRICECHANGEFOR As String
        Get
            Return Dataservice.TT_ONETIMEPRICECHANGEFOR
        End Get
    End Property

    Public ReadOnly Property TT_OPEN As String
        Get
            Return Dataservice.TT_OPEN
        End Get
    End Property

    Public ReadOnly Property TT_OPENDELIVERIES As String
        Get
            Return Dataservice.TT_OPENDELIVERIES
        End Get
    End Property

    Public ReadOnly Property TT_OPENORDER As String
        Get
            Return Dataservice.TT_OPENORDER
        End Get
    End Property

    Public ReadOnly Property TT_OPENORDERS As String
        Get
            Return Dataservice.TT_OPENORDERS
        End Get
    End Property

    ''' <summary>
    ''' As with TT_INVENTORYCOUNT, this is a String read from Dataservice; this class computes no
    ''' count for it.
    ''' </summary>
    Public ReadOnly Property TT_OPENORDERSCOUNT As String
        Get
            Return Dataservice.TT_OPENORDERSCOUNT
        End Get
    End Property

    Public ReadOnly Property TT_OPENORDERSTOTAL As String
        Get
            Return Dataservice.TT_OPENORDERSTOTAL
        End Get
    End Property

    Public ReadOnly Property TT_OPENPREAUTH As String
        Get
            Return Dataservice.TT_OPENPREAUTH
        End Get
    End Property

    Public ReadOnly Property TT_OPENPREAUTHCOUNT As String
        Get
            Return Dataservice.TT_OPENPREAUTHCOUNT
        End Get
    End Property

    Public ReadOnly Property TT_OPENPREAUTHREPORT As String
        Get
            Return Dataservice.TT_OPENPREAUTHREPORT
        End Get
    End Property

    Public ReadOnly Property TT_OPENPREAUTHS As String
        Get
            Return Dataservice.TT_OPENPREAUTHS
        End Get
    End Property

    Public ReadOnly Property TT_OPENTABS As String
        Get
            Return Dataservice.TT_OPENTABS
        End Get
    End Property

    Public ReadOnly Property TT_OPENTHECAMERAAPPANDSCANTHEQRCODE As String
        Get
            Return Dataservice.TT_OPENTHECAMERAAPPANDSCANTHEQRCODE
        End Get
    End Property

    Public ReadOnly Property TT_OPTIONS As String
        Get
            Return Dataservice.TT_OPTIONS
        End Get
    End Property

    Public ReadOnly Property TT_ORDER As String
        Get
            Return Dataservice.TT_ORDER
        End Get
    End Property

    Public ReadOnly Property TT_ORDERDETAILS As String
        Get
            Return Dataservice.TT_ORDERDETAILS
        End Get
    End Property

    Public ReadOnly Property TT_ORDERENTRYSCREENFUNCTIONBUTTONS As String
        Get
            Return Dataservice.TT_ORDERENTRYSCREENFUNCTIONBUTTONS
        End Get
    End Property

    Public ReadOnly Property TT_ORDERENTRYSCREENSETTINGS As String
        Get
            Return Dataservice.TT_ORDERENTRYSCREENSETTINGS
        End Get
    End Property

    Public ReadOnly Property TT_ORDERENTRYSCREENSETTLEBUTTONS As String
        Get
            Return Dataservice.TT_ORDERENTRYSCREENSETTLEBUTTONS
        End Get
    End Property

    Public ReadOnly Property TT_ORDERENTRYSCREENSUBMITBUTTON As String
        Get
            Return Dataservice.TT_ORDERENTRYSCREENSUBMITBUTTON
        End Get
    End Property

    Public ReadOnly Property TT_ORDERHASTRANSACTIONS As String
        Get
            Return Dataservice.TT_ORDERHASTRANSACTIONS
        End Get
    End Property

    Public ReadOnly Property TT_ORDERHISTORY As String
        Get
            Return Dataservice.TT_ORDERHISTORY
        End Get
    End Property

    ''' <summary>
    ''' TT_ORDERID, TT_ORDERNO and TT_ORDERNUMBER are three binding paths over three Dataservice
    ''' members. Swapping one for another on a page still resolves and shows a text, so a wrong
    ''' choice shows up only by reading the label.
    ''' </summary>
    Public ReadOnly Property TT_ORDERID As String
        Get
            Return Dataservice.TT_ORDERID
        End Get
    End Property

    Public ReadOnly Property TT_ORDERMANAGEMENT As String
        Get
            Return Dataservice.TT_ORDERMANAGEMENT
        End Get
    End Property

    Public ReadOnly Property TT_ORDERMODIFIEDATANOTHERSTATION As String
        Get
            Return Dataservice.TT_ORDERMODIFIEDATANOTHERSTATION
        End Get
    End Property

    Public ReadOnly Property TT_ORDERNAME As String
        Get
            Return Dataservice.TT_ORDERNAME
        End Get
    End Property

    Public ReadOnly Property TT_ORDERNO As String
        Get
            Return Dataservice.TT_ORDERNO
        End Get
    End Property

    Public ReadOnly Property TT_ORDERNOTES As String
        Get
            Return Dataservice.TT_ORDERNOTES
        End Get
    End Property

    ''' <summary>
    ''' TT_OrderNotFound is mixed-case while its neighbours are upper-case. Bindings must use this
    ''' exact spelling, and making it all capitals breaks them silently.
    ''' </summary>
    Public ReadOnly Property TT_OrderNotFound As String
        Get
            Return Dataservice.TT_OrderNotFound
        End Get
    End Property

    Public ReadOnly Property TT_ORDERNUMBER As String
        Get
            Return Dataservice.TT_ORDERNUMBER
        End Get
    End Property

    Public ReadOnly Property TT_ORDEROPTIONS As String
        Get
            Return Dataservice.TT_ORDEROPTIONS
        End Get
    End Property

    Public ReadOnly Property TT_ORDERS As String
        Get
            Return Dataservice.TT_ORDERS
        End Get
    End Property

    Public ReadOnly Property TT_ORDERSPLITINTO As String
        Get
            Return Dataservice.TT_ORDERSPLITINTO
        End Get
    End Property

    Public ReadOnly Property TT_ORDERSTHISTRIP As String
        Get
            Return Dataservice.TT_ORDERSTHISTRIP
        End Get
    End Property

    Public ReadOnly Property TT_ORDERSTODAY As String
        Get
            Return Dataservice.TT_ORDERSTODAY
        End Get
    End Property

    Public ReadOnly Property TT_ORDERSUMMARY As String
        Get
            Return Dataservice.TT_ORDERSUMMARY
        End Get
    End Property

    Public ReadOnly Property TT_ORDERTOTAL As String
        Get
            Return Dataservice.TT_ORDERTOTAL
        End Get
    End Property

    Public ReadOnly Property TT_ORDERTRANSFERRED As String
        Get
            Return Dataservice.TT_ORDERTRANSFERRED
        End Get
    End Property

    Public ReadOnly Property TT_ORDERTYPE As String
        Get
            Return Dataservice.TT_ORDERTYPE
        End Get
    End Property

    Public ReadOnly Property TT_ORDERTYPES As String
        Get
            Return Dataservice.TT_ORDERTYPES
        End Get
    End Property

    Public ReadOnly Property TT_ORDERVOIDS As String
        Get
            Return Dataservice.TT_ORDERVOIDS
        End Get
    End Property

    Public ReadOnly Property TT_ORIGINALQUANTITY As String
        Get
            Return Dataservice.TT_ORIGINALQUANTITY
        End Get
    End Property

    Public ReadOnly Property TT_OTHERSETTINGS As String
        Get
            Return Dataservice.TT_OTHERSETTINGS
        End Get
    End Property

    ''' <summary>
    ''' TT_Out follows the same casing rule as TT_Later and TT_Now.
    ''' </summary>
    Public ReadOnly Property TT_Out As String
        Get
            Return Dataservice.TT_Out
        End Get
    End Property

    Public ReadOnly Property TT_OVERBARTABLIMIT As String
        Get
            Return Dataservice.TT_OVERBARTABLIMIT
        End Get
    End Property

    Public ReadOnly Property TT_OVERRIDEDUPLICATETRANSACTION As String
        Get
            Return Dataservice.TT_OVERRIDEDUPLICATETRANSACTION
        End Get
    End Property

    Public ReadOnly Property TT_PAGER As String
        Get
            Return Dataservice.TT_PAGER
        End Get
    End Property

    Public ReadOnly Property TT_PAID As String
        Get
            Return Dataservice.TT_PAID
        End Get
    End Property

    Public ReadOnly Property TT_PASSWORD As String
        Get
            Return Dataservice.TT_PASSWORD
        End Get
    End Property

    Public ReadOnly Property TT_PAYATDELIVERY As String
        Get
            Return Dataservice.TT_PAYATDELIVERY
        End Get
    End Property

    Public ReadOnly Property TT_PAYATPICKUP As String
        Get
            Return Dataservice.TT_PAYATPICKUP
        End Get
    End Property

    Public ReadOnly Property TT_PAYMENT As String
        Get
            Return Dataservice.TT_PAYMENT
        End Get
    End Property

    Public ReadOnly Property TT_PAYMENTAMOUNT As String
        Get
            Return Dataservice.TT_PAYMENTAMOUNT
        End Get
    End Property

    Public ReadOnly Property TT_PAYMENTMETHOD As String
        Get
            Return Dataservice.TT_PAYMENTMETHOD
        End Get
    End Property

    Public ReadOnly Property TT_PAYOUT As String
        Get
            Return Dataservice.TT_PAYOUT
        End Get
    End Property

    Public ReadOnly Property TT_PAYOUTNOTE As String
        Get
            Return Dataservice.TT_PAYOUTNOTE
        End Get
    End Property

    Public ReadOnly Property TT_PCNAME As String
        Get
            Return Dataservice.TT_PCNAME
        End Get
    End Property

    Public ReadOnly Property TT_PERCENT As String
        Get
            Return Dataservice.TT_PERCENT
        End Get
    End Property

    Public ReadOnly Property TT_PERCENTAGE As String
        Get
            Return Dataservice.TT_PERCENTAGE
        End Get
    End Property

    Public ReadOnly Property TT_PERCENTAGEDISCOUNT As String
        Get
            Return Dataservice.TT_PERCENTAGEDISCOUNT
        End Get
    End Property

    Public ReadOnly Property TT_PHONE As String
        Get
            Return Dataservice.TT_PHONE
        End Get
    End Property

    Public ReadOnly Property TT_PHONENUMBER As String
        Get
            Return Dataservice.TT_PHONENUMBER
        End Get
    End Property

    Public ReadOnly Property TT_PHONENUMBERBLOCKED As String
        Get
            Return Dataservice.TT_PHONENUMBERBLOCKED
        End Get
    End Property

    Public ReadOnly Property TT_PHONENUMBERERROR As String
        Get
            Return Dataservice.TT_PHONENUMBERERROR
        End Get
    End Property

    Public ReadOnly Property TT_PICKONLYONE As String
        Get
            Return Dataservice.TT_PICKONLYONE
        End Get
    End Property

    Public ReadOnly Property TT_PINLOGIN As String
        Get
            Return Dataservice.TT_PINLOGIN
        End Get
    End Property

    Public ReadOnly Property TT_PLEASEREPLYTOCONFIRMYOURRESERVATION As String
        Get
            Return Dataservice.TT_PLEASEREPLYTOCONFIRMYOURRESERVATION
        End Get
    End Property

    Public ReadOnly Property TT_PLEASEWAIT As String
        Get
            Return Dataservice.TT_PLEASEWAIT
        End Get
    End Property

    Public ReadOnly Property TT_PM As String
        Get
            Return Dataservice.TT_PM
        End Get
    End Property

    Public ReadOnly Property TT_POSITIONPIXELS As String
        Get
            Return Dataservice.TT_POSITIONPIXELS
        End Get
    End Property

    Public ReadOnly Property TT_POSSTATION As String
        Get
            Return Dataservice.TT_POSSTATION
        End Get
    End Property

    Public ReadOnly Property TT_POSSTATIONID As String
        Get
            Return Dataservice.TT_POSSTATIONID
        End Get
    End Property

    Public ReadOnly Property TT_POSTALCODE As String
        Get
            Return Dataservice.TT_POSTALCODE
        End Get
    End Property

    Public ReadOnly Property TT_PRACTICEMODE As String
        Get
            Return Dataservice.TT_PRACTICEMODE
        End Get
    End Property

    ''' <summary>
    ''' TT_PRACTICEMODEDISABLED and TT_PRACTICEMODEENABLED are both always available. This class
    ''' checks no mode flag and does not choose between them, so a page that shows one or the other
    ''' has to make that choice itself.
    ''' </summary>
    Public ReadOnly Property TT_PRACTICEMODEDISABLED As String
        Get
            Return Dataservice.TT_PRACTICEMODEDISABLED
        End Get
    End Property

    Public ReadOnly Property TT_PRACTICEMODEENABLED As String
        Get
            Return Dataservice.TT_PRACTICEMODEENABLED
        End Get
    End Property

    Public ReadOnly Property TT_PREAUTH As String
        Get
            Return Dataservice.TT_PREAUTH
        End Get
    End Property

    Public ReadOnly Property TT_PREAUTHORIZECARD As String
        Get
            Return Dataservice.TT_PREAUTHORIZECARD
        End Get
    End Property

    Public ReadOnly Property TT_PREAUTHTRANSACTIONALREADYCAPTURED As String
        Get
            Return Dataservice.TT_PREAUTHTRANSACTIONALREADYCAPTURED
        End Get
    End Property

    Public ReadOnly Property TT_PREFERREDSECTION As String
        Get
            Return Dataservice.TT_PREFERREDSECTION
        End Get
    End Property

    Public ReadOnly Property TT_PREP As String
        Get
            Return Dataservice.TT_PREP
        End Get
    End Property

    Public ReadOnly Property TT_PREPPRINTER As String
        Get
            Return Dataservice.TT_PREPPRINTER
        End Get
    End Property

    Public ReadOnly Property TT_PREPPRINTEROVERRIDEMESSAGE As String
        Get
            Return Dataservice.TT_PREPPRINTEROVERRIDEMESSAGE
        End Get
    End Property

    Public ReadOnly Property TT_PREPPRINTERS As String
        Get
            Return Dataservice.TT_PREPPRINTERS
        End Get
    End Property

    Public ReadOnly Property TT_PREPTICKETS As String
        Get
            Return Dataservice.TT_PREPTICKETS
        End Get
    End Property

    ''' <summary>
    ''' The PRESS texts from here on are read-only strings. No getter here performs the action the
    ''' text describes; a button that shows one of them still needs its own command to do anything.
    ''' </summary>
    Public ReadOnly Property TT_PRESSABUTTONTOCHANGETHECOLOR As String
        Get
            Return Dataservice.TT_PRESSABUTTONTOCHANGETHECOLOR
        End Get
    End Property

    Public ReadOnly Property TT_PRESSSUBMITTOSPLITTHEORDER As String
        Get
            Return Dataservice.TT_PRESSSUBMITTOSPLITTHEORDER
        End Get
    End Property

    Public ReadOnly Property TT_PRESSTHEBUTTONTORESETTHECASHDRAWER As String
        Get
            Return Dataservice.TT_PRESSTHEBUTTONTORESETTHECASHDRAWER
        End Get
    End Property

    Public ReadOnly Property TT_PRESSTHEBUTTONTORUNTHEENDOFDAY As String
        Get
            Return Dataservice.TT_PRESSTHEBUTTONTORUNTHEENDOFDAY
        End Get
    End Property

    Public ReadOnly Property TT_PRESSTHESETTLEBUTTONANDVOIDTHETRANSACTIONSFIRST As String
        Get
            Return Dataservice.TT_PRESSTHESETTLEBUTTONANDVOIDTHETRANSACTIONSFIRST
        End Get
    End Property

    Public ReadOnly Property TT_PRESSTOCHANGE As String
        Get
            Return Dataservice.TT_PRESSTOCHANGE
        End Get
    End Property

    Public ReadOnly Property TT_PRESSTOCHANGEORDERTYPE As String
        Get
            Return Dataservice.TT_PRESSTOCHANGEORDERTYPE
        End Get
    End Property

    ''' <summary>
    ''' These two properties sit outside the alphabetical run of the rest of the file. Declaration
    ''' order has no effect on binding or lookup, so they can be moved. Only the names must match
    ''' the bindings and the Dataservice members they read.
    ''' </summary>
    Public ReadOnly Property TT_NODELIVERYAPPMOBILEDEVICEASSIGNEDTO As String
        Get
            Return Dataservice.TT_NODELIVERYAPPMOBILEDEVICEASSIGNEDTO
        End Get
    End Property

    Public ReadOnly Property TT_DELIVERYAPPMOBILEDEVICECODE As String
        Get
            Return Dataservice.TT_DELIVERYAPPMOBILEDEVICECODE
        End Get
    End Property

    Public ReadOnly Property TT_PRESSTOSELECT As String
        Get
            Return Dataservice.TT_PRESSTOSELECT
        End Get
    End Property

    Public ReadOnly Property TT_PREVIOUSSTARTAMOUNT As String
        Get
            Return Dataservice.TT_PREVIOUSSTARTAMOUNT
        End Get
    End Property

    Public ReadOnly Property TT_PREVIOUSVALUE As String
        Get
            Return Dataservice.TT_PREVIOUSVALUE
        End Get
    End Property

    Public ReadOnly Property TT_PRICE As String
        Get
            Return Dataservice.TT_PRICE
        End Get
    End Property

    Public ReadOnly Property TT_PRICECHANGE As String
        Get
            Return Dataservice.TT_PRICECHANGE
        End Get
    End Property

    Public ReadOnly Property TT_PRICECHANGES As String
        Get
            Return Dataservice.TT_PRICECHANGES
        End Get
    End Property

    Public ReadOnly Property TT_PRINT As String
        Get
            Return Dataservice.TT_PRINT
        End Get
    End Property

    Public ReadOnly Property TT_PRINTCONFIRMATION As String
        Get
            Return Dataservice.TT_PRINTCONFIRMATION
        End Get
    End Property

    Public ReadOnly Property TT_PRINTERS As String
        Get
            Return Dataservice.TT_PRINTERS
        End Get
    End Property

    Public ReadOnly Property TT_PRINTFISCALTICKET As String
        Get
            Return Dataservice.TT_PRINTFISCALTICKET
        End Get
    End Property

    Public ReadOnly Property TT_PRINTRECEIPT As String
        Get
            Return Dataservice.TT_PRINTRECEIPT
        End Get
    End Property

    Public ReadOnly Property TT_PRINTSIGNATURESLIP As String
        Get
            Return Dataservice.TT_PRINTSIGNATURESLIP
        End Get
    End Property

    Public ReadOnly Property TT_PRINTSTATUS As String
        Get
            Return Dataservice.TT_PRINTSTATUS
        End Get
    End Property

    Public ReadOnly Property TT_PRINTSUMMARY As String
        Get
            Return Dataservice.TT_PRINTSUMMARY
        End Get
    End Property

    Public ReadOnly Property TT_PROCESSINGFEEMESSAGE As String
        Get
            Return Dataservice.TT_PROCESSINGFEEMESSAGE
        End Get
    End Property

    Public ReadOnly Property TT_PROCESSTRANSACTION As String
        Get
            Return Dataservice.TT_PROCESSTRANSACTION
        End Get
    End Property

    Public ReadOnly Property TT_PURCHASEDFROM As String
        Get
            Return Dataservice.TT_PURCHASEDFROM
        End Get
    End Property

    Public ReadOnly Property TT_QRCODE As String
        Get
            Return Dataservice.TT_QRCODE
        End Get
    End Property

    Public ReadOnly Property TT_QUANTITY As String
        Get
            Return Dataservice.TT_QUANTITY
        End Get
    End Property

    Public ReadOnly Property TT_RATE As String
        Get
            Return Dataservice.TT_RATE
        End Get
    End Property

    Public ReadOnly Property TT_READYTIME As String
        Get
            Return Dataservice.TT_READYTIME
        End Get
    End Property

    Public ReadOnly Property TT_REASON As String
        Get
            Return Dataservice.TT_REASON
        End Get
    End Property

    Public ReadOnly Property TT_REBOOTWINDOWS As String
        Get
            Return Dataservice.TT_REBOOTWINDOWS
        End Get
    End Property

    Public ReadOnly Property TT_RECALL As String
        Get
            Return Dataservice.TT_RECALL
        End Get
    End Property

    Public ReadOnly Property TT_RECALLORDER As String
        Get
            Return Dataservice.TT_RECALLORDER
        End Get
    End Property

    Public ReadOnly Property TT_RECEIPT As String
        Get
            Return Dataservice.TT_RECEIPT
        End Get
    End Property

    Public ReadOnly Property TT_RECEIPTPRINTER As String
        Get
            Return Dataservice.TT_RECEIPTPRINTER
        End Get
    End Property

    ''' <summary>
    ''' A text added to this class has to be a Public property, as all of these are. Xamarin.Forms
    ''' bindings find public properties only, so a Friend property or a public field compiles and
    ''' stays invisible to the page.
    ''' </summary>
    Public ReadOnly Property TT_RECEIVED As String
        Get
            Return Dataservice.TT_RECEIVED
        End Get
    End Property

End Class
End Namespace
