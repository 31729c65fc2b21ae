' Supplies the translated interface texts whose names run from TT_RECEIVEINVENTORY to
' TT_TITLEBARFOREGROUND, as read-only properties on the abstract view-model base that screens
' inherit. Data takes one path: a text held by the Dataservice member of the same name goes
' through its getter and on to whichever view binds that property name. The getters share no state
' with each other or with the rest of BaseViewModel, need no call order and do no work beyond that
' one read. The Imports brings ObservableObject into scope. Through it a derived view model can
' call OnPropertyChanged with one of these names to make a bound label read its text again.
Imports CommunityToolkit.Mvvm.ComponentModel

Namespace ViewModels.Base
Partial Public MustInherit Class BaseViewModel
    Inherits ObservableObject

    ''' <summary>
    ''' Every member of this class follows one pattern. Each is a read-only String whose getter
    ''' returns the Dataservice member of the same name, with no backing field and no cache. Because
    ''' the value is read again on each get, a text changed in Dataservice is what the next read
    ''' returns. Nothing here raises PropertyChanged, though, so a bound view shows a new text only
    ''' after a change notice for that property name is raised or the binding is set up again. The
    ''' class is MustInherit, so screens reach these texts by deriving from it, never by creating
    ''' it.
    ''' </summary>
    Public ReadOnly Property TT_RECEIVEINVENTORY As String
        Get
            ' The property name is the binding path, and it must match the Dataservice member name
            ' one to one. Xamarin.Forms looks the path up by reflection at run time. A rename
            ' therefore compiles cleanly, while every view that binds the old name shows an empty
            ' label, with only a binding warning in the debug output.
            Return Dataservice.TT_RECEIVEINVENTORY
        End Get
    End Property

    ''' <summary>
    ''' Adding a property here that differs from an existing member of BaseViewModel only in letter
    ''' case is a compile error, because Visual Basic matches names without regard to case. That
    ''' holds across every Partial declaration of the class, not just this one.
    ''' </summary>
    Public ReadOnly Property TT_RECENTCALLS As String
        Get
            ' There is no fallback here. If Dataservice returns Nothing for a member, the property
            ' returns Nothing too, and a bound label shows empty rather than showing the property
            ' name.
            Return Dataservice.TT_RECENTCALLS
        End Get
    End Property

    Public ReadOnly Property TT_RECIPES As String
        Get
            ' A new text needs its Dataservice member to exist first. The getter names that member
            ' directly, so the project will not compile until it is there.
            Return Dataservice.TT_RECIPES
        End Get
    End Property

    ''' <summary>
    ''' TT_RECIPIENT and TT_SELECTTHERECIPIENT further down read two different Dataservice members,
    ''' so editing the source of one changes only the labels bound to that one.
    ''' </summary>
    Public ReadOnly Property TT_RECIPIENT As String
        Get
            ' These properties have no setter. Bind them one way only, because a two-way binding
            ' has nothing to write back to.
            Return Dataservice.TT_RECIPIENT
        End Get
    End Property

    ''' <summary>
    ''' No text here is built from another. TT_REDEMPTIONHISTORY is not TT_REDEEMED plus a suffix,
    ''' and each getter returns only its own Dataservice member.
    ''' </summary>
    Public ReadOnly Property TT_REDEEMED As String
        Get
            Return Dataservice.TT_REDEEMED
        End Get
    End Property

    Public ReadOnly Property TT_REDEMPTIONHISTORY As String
        Get
            Return Dataservice.TT_REDEMPTIONHISTORY
        End Get
    End Property

    ''' <summary>
    ''' Reading TT_REFRESH refreshes nothing. Getters with action-like names further down, such as
    ''' TT_RUNENDOFDAY, TT_SHUTDOWN or TT_STOPTIMER, likewise only return a String and change no
    ''' state in the view model.
    ''' </summary>
    Public ReadOnly Property TT_REFRESH As String
        Get
            Return Dataservice.TT_REFRESH
        End Get
    End Property

    ''' <summary>
    ''' TT_REFUND and TT_REFUNDS differ only by a final S. A binding path with the wrong form still
    ''' finds a real property, so it shows the other text and raises no binding error.
    ''' </summary>
    Public ReadOnly Property TT_REFUND As String
        Get
            Return Dataservice.TT_REFUND
        End Get
    End Property

    ''' <summary>
    ''' TT_REFUNDCONFIRMATION and TT_REFUNDCONFIRMATIONMESSAGE are two independent members. One
    ''' cannot stand in for the other without the view showing a different text.
    ''' </summary>
    Public ReadOnly Property TT_REFUNDCONFIRMATION As String
        Get
            Return Dataservice.TT_REFUNDCONFIRMATION
        End Get
    End Property

    Public ReadOnly Property TT_REFUNDCONFIRMATIONMESSAGE As String
        Get
            Return Dataservice.TT_REFUNDCONFIRMATIONMESSAGE
        End Get
    End Property

    Public ReadOnly Property TT_REFUNDS As String
        Get
            Return Dataservice.TT_REFUNDS
        End Get
    End Property

    Public ReadOnly Property TT_REGION As String
        Get
            Return Dataservice.TT_REGION
        End Get
    End Property

    Public ReadOnly Property TT_REGISTEREDDEVICES As String
        Get
            Return Dataservice.TT_REGISTEREDDEVICES
        End Get
    End Property

    Public ReadOnly Property TT_REGULARMENU As String
        Get
            Return Dataservice.TT_REGULARMENU
        End Get
    End Property

    ''' <summary>
    ''' The type is String, as for every member in this file. This getter computes no price, and
    ''' TT_SPECIALPRICE further down reads a separate Dataservice member.
    ''' </summary>
    Public ReadOnly Property TT_REGULARPRICE As String
        Get
            Return Dataservice.TT_REGULARPRICE
        End Get
    End Property

    ''' <summary>
    ''' TT_REMAINING, TT_REMAININGAMOUNT and TT_REMAININGBALANCE are three separate texts. Binding
    ''' TT_REMAINING where one of the longer names was meant compiles and runs, but shows the short
    ''' text.
    ''' </summary>
    Public ReadOnly Property TT_REMAINING As String
        Get
            Return Dataservice.TT_REMAINING
        End Get
    End Property

    Public ReadOnly Property TT_REMAININGAMOUNT As String
        Get
            Return Dataservice.TT_REMAININGAMOUNT
        End Get
    End Property

    Public ReadOnly Property TT_REMAININGBALANCE As String
        Get
            Return Dataservice.TT_REMAININGBALANCE
        End Get
    End Property

    ''' <summary>
    ''' TT_REMOVEFROMLIST and TT_REMOVEITEM each read their own Dataservice member, and this getter
    ''' removes nothing.
    ''' </summary>
    Public ReadOnly Property TT_REMOVEFROMLIST As String
        Get
            Return Dataservice.TT_REMOVEFROMLIST
        End Get
    End Property

    Public ReadOnly Property TT_REMOVEITEM As String
        Get
            Return Dataservice.TT_REMOVEITEM
        End Get
    End Property

    Public ReadOnly Property TT_REORDER As String
        Get
            Return Dataservice.TT_REORDER
        End Get
    End Property

    Public ReadOnly Property TT_REPORTS As String
        Get
            Return Dataservice.TT_REPORTS
        End Get
    End Property

    ''' <summary>
    ''' TT_REPRINTPREP and TT_SENDTOPREP, further down, are unrelated members despite the shared
    ''' PREP ending.
    ''' </summary>
    Public ReadOnly Property TT_REPRINTPREP As String
        Get
            Return Dataservice.TT_REPRINTPREP
        End Get
    End Property

    ''' <summary>
    ''' TT_REQUIRED is separate from TT_RESETREQUIRED below, so a text changed for one leaves the
    ''' other as it was.
    ''' </summary>
    Public ReadOnly Property TT_REQUIRED As String
        Get
            Return Dataservice.TT_REQUIRED
        End Get
    End Property

    ''' <summary>
    ''' The reservation family here, TT_RESERVATIONDATE, TT_RESERVATIONID and TT_RESERVATIONS, sits
    ''' apart from TT_SETRESERVATIONDATE under S and TT_SELECTTHERESERVATION. Each of them has its
    ''' own source.
    ''' </summary>
    Public ReadOnly Property TT_RESERVATIONDATE As String
        Get
            Return Dataservice.TT_RESERVATIONDATE
        End Get
    End Property

    Public ReadOnly Property TT_RESERVATIONID As String
        Get
            Return Dataservice.TT_RESERVATIONID
        End Get
    End Property

    Public ReadOnly Property TT_RESERVATIONS As String
        Get
            Return Dataservice.TT_RESERVATIONS
        End Get
    End Property

    ''' <summary>
    ''' This name has a double S, RESERVATIONS then ENDDATE, and so does TT_RESERVATIONSSTARTDATE
    ''' below. A binding written as TT_RESERVATIONENDDATE or TT_RESERVATIONSTARTDATE matches no
    ''' member in this file.
    ''' </summary>
    Public ReadOnly Property TT_RESERVATIONSENDDATE As String
        Get
            Return Dataservice.TT_RESERVATIONSENDDATE
        End Get
    End Property

    Public ReadOnly Property TT_RESERVATIONSSTARTDATE As String
        Get
            Return Dataservice.TT_RESERVATIONSSTARTDATE
        End Get
    End Property

    ''' <summary>
    ''' TT_RESETCASHDRAWER and TT_RESETDRAWER below are separate members with separate Dataservice
    ''' sources. A binding names exactly one of them.
    ''' </summary>
    Public ReadOnly Property TT_RESETCASHDRAWER As String
        Get
            Return Dataservice.TT_RESETCASHDRAWER
        End Get
    End Property

    Public ReadOnly Property TT_RESETDRAWER As String
        Get
            Return Dataservice.TT_RESETDRAWER
        End Get
    End Property

    Public ReadOnly Property TT_RESETREQUIRED As String
        Get
            Return Dataservice.TT_RESETREQUIRED
        End Get
    End Property

    ''' <summary>
    ''' Reading this text changes no colours. It is a String from Dataservice, like TT_SELECTACOLOR
    ''' and TT_TITLEBARFOREGROUND.
    ''' </summary>
    Public ReadOnly Property TT_RESETTODEFAULTCOLORS As String
        Get
            Return Dataservice.TT_RESETTODEFAULTCOLORS
        End Get
    End Property

    Public ReadOnly Property TT_RETAIL As String
        Get
            Return Dataservice.TT_RETAIL
        End Get
    End Property

    Public ReadOnly Property TT_RETAILINVENTORYVERIFICATION As String
        Get
            Return Dataservice.TT_RETAILINVENTORYVERIFICATION
        End Get
    End Property

    Public ReadOnly Property TT_RETAILITEMS As String
        Get
            Return Dataservice.TT_RETAILITEMS
        End Get
    End Property

    Public ReadOnly Property TT_RETRIEVINGFOLIOS As String
        Get
            Return Dataservice.TT_RETRIEVINGFOLIOS
        End Get
    End Property

    ''' <summary>
    ''' TT_RETURNTOINVENTORY and TT_RETURNTOINVENTORYMESSAGE are paired by name only. Neither getter
    ''' reads the other, and TT_RETURNTOORDER is a third, separate text.
    ''' </summary>
    Public ReadOnly Property TT_RETURNTOINVENTORY As String
        Get
            Return Dataservice.TT_RETURNTOINVENTORY
        End Get
    End Property

    Public ReadOnly Property TT_RETURNTOINVENTORYMESSAGE As String
        Get
            Return Dataservice.TT_RETURNTOINVENTORYMESSAGE
        End Get
    End Property

    Public ReadOnly Property TT_RETURNTOORDER As String
        Get
            Return Dataservice.TT_RETURNTOORDER
        End Get
    End Property

    Public ReadOnly Property TT_REWARDS As String
        Get
            Return Dataservice.TT_REWARDS
        End Get
    End Property

    ''' <summary>
    ''' Only a String prompt comes back here. The getter produces no QR code and no image.
    ''' </summary>
    Public ReadOnly Property TT_REWARDSAPPSCANTHEQRCODE As String
        Get
            Return Dataservice.TT_REWARDSAPPSCANTHEQRCODE
        End Get
    End Property

    Public ReadOnly Property TT_REWARDSCARD As String
        Get
            Return Dataservice.TT_REWARDSCARD
        End Get
    End Property

    Public ReadOnly Property TT_ROOM As String
        Get
            Return Dataservice.TT_ROOM
        End Get
    End Property

    ''' <summary>
    ''' TT_ROOMCHARGE, TT_ROOMNAME and TT_ROOMSETTINGS each read their own member. None of them is
    ''' TT_ROOM with something added.
    ''' </summary>
    Public ReadOnly Property TT_ROOMCHARGE As String
        Get
            Return Dataservice.TT_ROOMCHARGE
        End Get
    End Property

    Public ReadOnly Property TT_ROOMNAME As String
        Get
            Return Dataservice.TT_ROOMNAME
        End Get
    End Property

    Public ReadOnly Property TT_ROOMSETTINGS As String
        Get
            Return Dataservice.TT_ROOMSETTINGS
        End Get
    End Property

    Public ReadOnly Property TT_ROUTE As String
        Get
            Return Dataservice.TT_ROUTE
        End Get
    End Property

    Public ReadOnly Property TT_RUNENDOFDAY As String
        Get
            Return Dataservice.TT_RUNENDOFDAY
        End Get
    End Property

    Public ReadOnly Property TT_SALE As String
        Get
            Return Dataservice.TT_SALE
        End Get
    End Property

    Public ReadOnly Property TT_SALESTODATE As String
        Get
            Return Dataservice.TT_SALESTODATE
        End Get
    End Property

    ''' <summary>
    ''' TT_SALESTOTAL and TT_SETTLEDORDERSTOTAL further down are different texts. Neither holds an
    ''' amount; both are Strings returned as they are.
    ''' </summary>
    Public ReadOnly Property TT_SALESTOTAL As String
        Get
            Return Dataservice.TT_SALESTOTAL
        End Get
    End Property

    ''' <summary>
    ''' Five save texts sit in a row: TT_SAVE, TT_SAVEANDDONOTSHOWAGAIN,
    ''' TT_SAVEANYWAYOVERWRITECHANGES, TT_SAVECHANGES and TT_SAVENOTES, with TT_SAVEPAYMENT after
    ''' them. Each has a separate source, so swapping one for another in a view changes the wording
    ''' shown.
    ''' </summary>
    Public ReadOnly Property TT_SAVE As String
        Get
            Return Dataservice.TT_SAVE
        End Get
    End Property

    Public ReadOnly Property TT_SAVEANDDONOTSHOWAGAIN As String
        Get
            Return Dataservice.TT_SAVEANDDONOTSHOWAGAIN
        End Get
    End Property

    Public ReadOnly Property TT_SAVEANYWAYOVERWRITECHANGES As String
        Get
            Return Dataservice.TT_SAVEANYWAYOVERWRITECHANGES
        End Get
    End Property

    Public ReadOnly Property TT_SAVECHANGES As String
        Get
            Return Dataservice.TT_SAVECHANGES
        End Get
    End Property

    Public ReadOnly Property TT_SAVENOTES As String
        Get
            Return Dataservice.TT_SAVENOTES
        End Get
    End Property

    Public ReadOnly Property TT_SAVEPAYMENT As String
        Get
            Return Dataservice.TT_SAVEPAYMENT
        End Get
    End Property

    ''' <summary>
    ''' TT_SCALEWEIGHT returns a String and reads no scale. Any weight value shown next to it comes
    ''' from somewhere other than this getter.
    ''' </summary>
    Public ReadOnly Property TT_SCALEWEIGHT As String
        Get
            Return Dataservice.TT_SCALEWEIGHT
        End Get
    End Property

    Public ReadOnly Property TT_SCANTHEBARCODEORENTERTHEORDERNUMBER As String
        Get
            Return Dataservice.TT_SCANTHEBARCODEORENTERTHEORDERNUMBER
        End Get
    End Property

    Public ReadOnly Property TT_SCANTHEEMPLOYEEBADGE As String
        Get
            Return Dataservice.TT_SCANTHEEMPLOYEEBADGE
        End Get
    End Property

    ''' <summary>
    ''' TT_SCHEDULE and TT_SCHEDULED differ by one letter. A typo in the binding resolves to the
    ''' other real property and shows its text, with no binding error.
    ''' </summary>
    Public ReadOnly Property TT_SCHEDULE As String
        Get
            Return Dataservice.TT_SCHEDULE
        End Get
    End Property

    Public ReadOnly Property TT_SCHEDULED As String
        Get
            Return Dataservice.TT_SCHEDULED
        End Get
    End Property

    ''' <summary>
    ''' TT_SEARCH and the five TT_SEARCHBY names after it, plus TT_SEARCHMENUITEMS, are seven
    ''' independent texts. Binding the bare TT_SEARCH gives its own text, not a combined one.
    ''' </summary>
    Public ReadOnly Property TT_SEARCH As String
        Get
            Return Dataservice.TT_SEARCH
        End Get
    End Property

    Public ReadOnly Property TT_SEARCHBYITEM As String
        Get
            Return Dataservice.TT_SEARCHBYITEM
        End Get
    End Property

    Public ReadOnly Property TT_SEARCHBYNAME As String
        Get
            Return Dataservice.TT_SEARCHBYNAME
        End Get
    End Property

    Public ReadOnly Property TT_SEARCHBYORDERNUMBER As String
        Get
            Return Dataservice.TT_SEARCHBYORDERNUMBER
        End Get
    End Property

    Public ReadOnly Property TT_SEARCHBYPLU As String
        Get
            Return Dataservice.TT_SEARCHBYPLU
        End Get
    End Property

    Public ReadOnly Property TT_SEARCHBYSKU As String
        Get
            Return Dataservice.TT_SEARCHBYSKU
        End Get
    End Property

    Public ReadOnly Property TT_SEARCHMENUITEMS As String
        Get
            Return Dataservice.TT_SEARCHMENUITEMS
        End Get
    End Property

    ''' <summary>
    ''' The name describes an outcome, but reading it clears no search results. It returns only the
    ''' Dataservice text.
    ''' </summary>
    Public ReadOnly Property TT_SEARCHRESULTSCLEARED As String
        Get
            Return Dataservice.TT_SEARCHRESULTSCLEARED
        End Get
    End Property

    Public ReadOnly Property TT_SEATED As String
        Get
            Return Dataservice.TT_SEATED
        End Get
    End Property

    Public ReadOnly Property TT_SELECTABEVERAGEFOREACHGUEST As String
        Get
            Return Dataservice.TT_SELECTABEVERAGEFOREACHGUEST
        End Get
    End Property

    Public ReadOnly Property TT_SELECTACALLER As String
        Get
            Return Dataservice.TT_SELECTACALLER
        End Get
    End Property

    ''' <summary>
    ''' TT_SELECTACASHDRAWER and TT_SELECTTHECASHDRAWER further down both exist, differing only in A
    ''' versus THE. Each reads its own member, so the two prompts can be worded differently.
    ''' </summary>
    Public ReadOnly Property TT_SELECTACASHDRAWER As String
        Get
            Return Dataservice.TT_SELECTACASHDRAWER
        End Get
    End Property

    Public ReadOnly Property TT_SELECTACOLOR As String
        Get
            Return Dataservice.TT_SELECTACOLOR
        End Get
    End Property

    Public ReadOnly Property TT_SELECTADEVICETOVIEWTHELOCATIONHISTORY As String
        Get
            Return Dataservice.TT_SELECTADEVICETOVIEWTHELOCATIONHISTORY
        End Get
    End Property

    Public ReadOnly Property TT_SELECTADISCOUNT As String
        Get
            Return Dataservice.TT_SELECTADISCOUNT
        End Get
    End Property

    Public ReadOnly Property TT_SELECTAMOUNT As String
        Get
            Return Dataservice.TT_SELECTAMOUNT
        End Get
    End Property

    Public ReadOnly Property TT_SELECTANACTIONORCHANGETHETABLESTATUSBELOW As String
        Get
            Return Dataservice.TT_SELECTANACTIONORCHANGETHETABLESTATUSBELOW
        End Get
    End Property

    Public ReadOnly Property TT_SELECTASTORE As String
        Get
            Return Dataservice.TT_SELECTASTORE
        End Get
    End Property

    ''' <summary>
    ''' TT_SELECTAUNIQUESTATIONID, TT_SELECTTHESTATIONID and TT_STATIONID are three separate texts,
    ''' and TT_SELECTAUNIQUETABLETID, TT_SELECTTHETABLETID and TT_TABLETID are three more.
    ''' </summary>
    Public ReadOnly Property TT_SELECTAUNIQUESTATIONID As String
        Get
            Return Dataservice.TT_SELECTAUNIQUESTATIONID
        End Get
    End Property

    Public ReadOnly Property TT_SELECTAUNIQUETABLETID As String
        Get
            Return Dataservice.TT_SELECTAUNIQUETABLETID
        End Get
    End Property

    Public ReadOnly Property TT_SELECTEDDATE As String
        Get
            Return Dataservice.TT_SELECTEDDATE
        End Get
    End Property

    ''' <summary>
    ''' The name ends in FOR, but nothing here appends an item name or any other value to the text.
    ''' Any such joining has to happen outside this getter.
    ''' </summary>
    Public ReadOnly Property TT_SELECTMODIFIERSFOR As String
        Get
            Return Dataservice.TT_SELECTMODIFIERSFOR
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHEACCOUNTLIMIT As String
        Get
            Return Dataservice.TT_SELECTTHEACCOUNTLIMIT
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHEBIRTHDAY As String
        Get
            Return Dataservice.TT_SELECTTHEBIRTHDAY
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHECASHDRAWER As String
        Get
            Return Dataservice.TT_SELECTTHECASHDRAWER
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHECATEGORY As String
        Get
            Return Dataservice.TT_SELECTTHECATEGORY
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHECURRENCY As String
        Get
            Return Dataservice.TT_SELECTTHECURRENCY
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHECUSTOMER As String
        Get
            Return Dataservice.TT_SELECTTHECUSTOMER
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHECUSTOMERACCOUNT As String
        Get
            Return Dataservice.TT_SELECTTHECUSTOMERACCOUNT
        End Get
    End Property

    ''' <summary>
    ''' This prompt is separate from TT_SELECTTHECASHDRAWER and TT_SELECTACASHDRAWER, so the three
    ''' cash-drawer prompts can read differently.
    ''' </summary>
    Public ReadOnly Property TT_SELECTTHEDRAWERTOADDANEWCASHDROP As String
        Get
            Return Dataservice.TT_SELECTTHEDRAWERTOADDANEWCASHDROP
        End Get
    End Property

    ''' <summary>
    ''' TT_SELECTTHEDRIVER and TT_SELECTTHEDRIVERTOTRANSFERORDER are distinct members. Unlike the
    ''' server transfer prompts, there is no THE ORDER form for the driver.
    ''' </summary>
    Public ReadOnly Property TT_SELECTTHEDRIVER As String
        Get
            Return Dataservice.TT_SELECTTHEDRIVER
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHEDRIVERTOTRANSFERORDER As String
        Get
            Return Dataservice.TT_SELECTTHEDRIVERTOTRANSFERORDER
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHEFOLIO As String
        Get
            Return Dataservice.TT_SELECTTHEFOLIO
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHEJOBTYPETOCLOCKIN As String
        Get
            Return Dataservice.TT_SELECTTHEJOBTYPETOCLOCKIN
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHELOOKUPMETHOD As String
        Get
            Return Dataservice.TT_SELECTTHELOOKUPMETHOD
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHEMENUCATEGORY As String
        Get
            Return Dataservice.TT_SELECTTHEMENUCATEGORY
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHENOSALEREASONTOOPENTHECASHDRAWER As String
        Get
            Return Dataservice.TT_SELECTTHENOSALEREASONTOOPENTHECASHDRAWER
        End Get
    End Property

    ''' <summary>
    ''' This and TT_SELECTTHENUMBEROFTIMESTOSPLITTHEORDER below are distinct texts, each read from
    ''' its own Dataservice member.
    ''' </summary>
    Public ReadOnly Property TT_SELECTTHENUMBEROFTIMESTOSPLIT As String
        Get
            Return Dataservice.TT_SELECTTHENUMBEROFTIMESTOSPLIT
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHENUMBEROFTIMESTOSPLITTHEORDER As String
        Get
            Return Dataservice.TT_SELECTTHENUMBEROFTIMESTOSPLITTHEORDER
        End Get
    End Property

    ''' <summary>
    ''' TT_SELECTTHEORDER, TT_SELECTTHEORDERSTOCOMBINE and TT_SELECTTHEORDERTYPE each read their own
    ''' Dataservice member. The shorter name is not a prefix that the longer texts reuse.
    ''' </summary>
    Public ReadOnly Property TT_SELECTTHEORDER As String
        Get
            Return Dataservice.TT_SELECTTHEORDER
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHEORDERSTOCOMBINE As String
        Get
            Return Dataservice.TT_SELECTTHEORDERSTOCOMBINE
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHEORDERTYPE As String
        Get
            Return Dataservice.TT_SELECTTHEORDERTYPE
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHEPAYMENTMETHOD As String
        Get
            Return Dataservice.TT_SELECTTHEPAYMENTMETHOD
        End Get
    End Property

    ''' <summary>
    ''' TT_SELECTTHEREASON, TT_SelectTheReasonToVoidOrder and TT_SELECTTHEVOIDREASON are three
    ''' separate texts. The casing of the middle one differs from the other two and must be kept.
    ''' </summary>
    Public ReadOnly Property TT_SELECTTHEREASON As String
        Get
            Return Dataservice.TT_SELECTTHEREASON
        End Get
    End Property

    ''' <summary>
    ''' This is one of the few names here in mixed case, and the spelling must stay exactly as it
    ''' is. Visual Basic ignores case, so the getter finds Dataservice.TT_SelectTheReasonToVoidOrder
    ''' whatever the casing. Xamarin.Forms binding paths are matched by exact case, though. Changing
    ''' this to upper case like its neighbours would still compile, but any binding written with the
    ''' current spelling would stop finding the property.
    ''' </summary>
    Public ReadOnly Property TT_SelectTheReasonToVoidOrder As String
        Get
            Return Dataservice.TT_SelectTheReasonToVoidOrder
        End Get
    End Property
    ''' <summary>
    ''' TT_SELECTTHERECIPE is separate from TT_RECIPES, and TT_SELECTTHERECIPIENT below is separate
    ''' from TT_RECIPIENT.
    ''' </summary>
    Public ReadOnly Property TT_SELECTTHERECIPE As String
        Get
            Return Dataservice.TT_SELECTTHERECIPE
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHERECIPIENT As String
        Get
            Return Dataservice.TT_SELECTTHERECIPIENT
        End Get
    End Property

    ''' <summary>
    ''' TT_SELECTTHEREFUNDMETHOD and TT_SELECTTHEPAYMENTMETHOD are separate texts, so a refund
    ''' screen that binds the payment prompt shows the payment wording.
    ''' </summary>
    Public ReadOnly Property TT_SELECTTHEREFUNDMETHOD As String
        Get
            Return Dataservice.TT_SELECTTHEREFUNDMETHOD
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHERESERVATION As String
        Get
            Return Dataservice.TT_SELECTTHERESERVATION
        End Get
    End Property

    ''' <summary>
    ''' TT_SELECTTHESERVERTOTRANSFER, TT_SELECTTHESERVERTOTRANSFERORDER and
    ''' TT_SELECTTHESERVERTOTRANSFERTHEORDER are three members reading three Dataservice members.
    ''' They may differ once translated, so none can be removed as a repeat without blanking the
    ''' labels bound to it.
    ''' </summary>
    Public ReadOnly Property TT_SELECTTHESERVERTOTRANSFER As String
        Get
            Return Dataservice.TT_SELECTTHESERVERTOTRANSFER
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHESERVERTOTRANSFERORDER As String
        Get
            Return Dataservice.TT_SELECTTHESERVERTOTRANSFERORDER
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHESERVERTOTRANSFERTHEORDER As String
        Get
            Return Dataservice.TT_SELECTTHESERVERTOTRANSFERTHEORDER
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHESPLITMETHOD As String
        Get
            Return Dataservice.TT_SELECTTHESPLITMETHOD
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHESTATIONID As String
        Get
            Return Dataservice.TT_SELECTTHESTATIONID
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHETABLE As String
        Get
            Return Dataservice.TT_SELECTTHETABLE
        End Get
    End Property

    ''' <summary>
    ''' TT_SELECTTHETABLESTATUSFORORDER, TT_SELECTANACTIONORCHANGETHETABLESTATUSBELOW and
    ''' TT_TABLESTATUS are three different members, and none of them is derived from another.
    ''' </summary>
    Public ReadOnly Property TT_SELECTTHETABLESTATUSFORORDER As String
        Get
            Return Dataservice.TT_SELECTTHETABLESTATUSFORORDER
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHETABLETID As String
        Get
            Return Dataservice.TT_SELECTTHETABLETID
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHETIME As String
        Get
            Return Dataservice.TT_SELECTTHETIME
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHEVERIFICATIONMETHOD As String
        Get
            Return Dataservice.TT_SELECTTHEVERIFICATIONMETHOD
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTHEVOIDREASON As String
        Get
            Return Dataservice.TT_SELECTTHEVOIDREASON
        End Get
    End Property

    Public ReadOnly Property TT_SELECTTODAYWEATHER As String
        Get
            Return Dataservice.TT_SELECTTODAYWEATHER
        End Get
    End Property

    ''' <summary>
    ''' TT_SENDEMAIL, TT_SENDMESSAGE, TT_SENDSMS, TT_SENDOUT and TT_SENDRECEIPTTOMOBILEPHONE send
    ''' nothing. TT_SENDER below differs from TT_SENDEMAIL only in its ending, so take care when
    ''' typing binding paths.
    ''' </summary>
    Public ReadOnly Property TT_SENDEMAIL As String
        Get
            Return Dataservice.TT_SENDEMAIL
        End Get
    End Property

    Public ReadOnly Property TT_SENDER As String
        Get
            Return Dataservice.TT_SENDER
        End Get
    End Property

    Public ReadOnly Property TT_SENDMESSAGE As String
        Get
            Return Dataservice.TT_SENDMESSAGE
        End Get
    End Property

    Public ReadOnly Property TT_SENDOUT As String
        Get
            Return Dataservice.TT_SENDOUT
        End Get
    End Property

    Public ReadOnly Property TT_SENDRECEIPTTOMOBILEPHONE As String
        Get
            Return Dataservice.TT_SENDRECEIPTTOMOBILEPHONE
        End Get
    End Property

    Public ReadOnly Property TT_SENDSMS As String
        Get
            Return Dataservice.TT_SENDSMS
        End Get
    End Property

    Public ReadOnly Property TT_SENDTOPREP As String
        Get
            Return Dataservice.TT_SENDTOPREP
        End Get
    End Property

    ''' <summary>
    ''' TT_SERIALNUMBER, TT_SERIALNUMBERLOOKUP and TT_SUBMITSERIALNUMBERREQUEST further down are
    ''' three independent texts.
    ''' </summary>
    Public ReadOnly Property TT_SERIALNUMBER As String
        Get
            Return Dataservice.TT_SERIALNUMBER
        End Get
    End Property

    Public ReadOnly Property TT_SERIALNUMBERLOOKUP As String
        Get
            Return Dataservice.TT_SERIALNUMBERLOOKUP
        End Get
    End Property

    ''' <summary>
    ''' TT_SERVER, TT_SERVERBANK, TT_SERVERLIABILITIES and TT_SERVERSALESREPORT each return their
    ''' own text. Removing TT_SERVER would not remove the others, since none of them refers to it.
    ''' </summary>
    Public ReadOnly Property TT_SERVER As String
        Get
            Return Dataservice.TT_SERVER
        End Get
    End Property

    Public ReadOnly Property TT_SERVERBANK As String
        Get
            Return Dataservice.TT_SERVERBANK
        End Get
    End Property

    Public ReadOnly Property TT_SERVERLIABILITIES As String
        Get
            Return Dataservice.TT_SERVERLIABILITIES
        End Get
    End Property

    Public ReadOnly Property TT_SERVERSALESREPORT As String
        Get
            Return Dataservice.TT_SERVERSALESREPORT
        End Get
    End Property

    ''' <summary>
    ''' TT_SETORDERSTARTTIME, TT_STARTTIME and TT_TIMESTARTED are three separate members with
    ''' similar meaning. The binding must name the exact one whose text is wanted.
    ''' </summary>
    Public ReadOnly Property TT_SETORDERSTARTTIME As String
        Get
            Return Dataservice.TT_SETORDERSTARTTIME
        End Get
    End Property

    Public ReadOnly Property TT_SETRESERVATIONDATE As String
        Get
            Return Dataservice.TT_SETRESERVATIONDATE
        End Get
    End Property

    ''' <summary>
    ''' TT_SETTINGS, TT_ROOMSETTINGS, TT_TABLESETTINGS and TT_TABLETSETTINGS are all separate.
    ''' TABLESETTINGS and TABLETSETTINGS differ by one letter, so a slip in a binding path lands on
    ''' the other property and raises no error.
    ''' </summary>
    Public ReadOnly Property TT_SETTINGS As String
        Get
            Return Dataservice.TT_SETTINGS
        End Get
    End Property

    ''' <summary>
    ''' TT_SETTLE and TT_SETTLED differ by one letter and read different members. The other SETTLE
    ''' names below, such as TT_SETTLECASH and TT_SETTLEORDER, are likewise independent.
    ''' </summary>
    Public ReadOnly Property TT_SETTLE As String
        Get
            Return Dataservice.TT_SETTLE
        End Get
    End Property

    ''' <summary>
    ''' Despite the name, this is a String text like every other member here, not a Boolean flag. A
    ''' visibility setting cannot bind to it without a converter.
    ''' </summary>
    Public ReadOnly Property TT_SETTLEBUTTONVISIBLE As String
        Get
            Return Dataservice.TT_SETTLEBUTTONVISIBLE
        End Get
    End Property

    Public ReadOnly Property TT_SETTLECASH As String
        Get
            Return Dataservice.TT_SETTLECASH
        End Get
    End Property

    Public ReadOnly Property TT_SETTLECREDIT As String
        Get
            Return Dataservice.TT_SETTLECREDIT
        End Get
    End Property

    Public ReadOnly Property TT_SETTLED As String
        Get
            Return Dataservice.TT_SETTLED
        End Get
    End Property

    ''' <summary>
    ''' This returns a String like its neighbours, not a number. No count of settled orders is
    ''' computed or held in this getter.
    ''' </summary>
    Public ReadOnly Property TT_SETTLEDORDERSCOUNT As String
        Get
            Return Dataservice.TT_SETTLEDORDERSCOUNT
        End Get
    End Property

    Public ReadOnly Property TT_SETTLEDORDERSTOTAL As String
        Get
            Return Dataservice.TT_SETTLEDORDERSTOTAL
        End Get
    End Property

    Public ReadOnly Property TT_SETTLEORDER As String
        Get
            Return Dataservice.TT_SETTLEORDER
        End Get
    End Property

    ''' <summary>
    ''' TT_SETTLEORDERCONFIRMATION and TT_SETTLEORDERCONFIRMATIONMESSAGE are separate members,
    ''' following the same pattern as the refund confirmation pair.
    ''' </summary>
    Public ReadOnly Property TT_SETTLEORDERCONFIRMATION As String
        Get
            Return Dataservice.TT_SETTLEORDERCONFIRMATION
        End Get
    End Property

    Public ReadOnly Property TT_SETTLEORDERCONFIRMATIONMESSAGE As String
        Get
            Return Dataservice.TT_SETTLEORDERCONFIRMATIONMESSAGE
        End Get
    End Property

    Public ReadOnly Property TT_SETTLEVOIDORTRANSFER As String
        Get
            Return Dataservice.TT_SETTLEVOIDORTRANSFER
        End Get
    End Property

    Public ReadOnly Property TT_SHORTCUTS As String
        Get
            Return Dataservice.TT_SHORTCUTS
        End Get
    End Property

    ''' <summary>
    ''' TT_SHOWALL, TT_SHOWEDITCONTROLS, TT_SHOWGRID, TT_SHOWMODIFIERS and TT_SHOWNAME are Strings,
    ''' not Booleans. An on or off state cannot bind to them directly, and reading them shows or
    ''' hides nothing.
    ''' </summary>
    Public ReadOnly Property TT_SHOWALL As String
        Get
            Return Dataservice.TT_SHOWALL
        End Get
    End Property

    Public ReadOnly Property TT_SHOWEDITCONTROLS As String
        Get
            Return Dataservice.TT_SHOWEDITCONTROLS
        End Get
    End Property

    Public ReadOnly Property TT_SHOWGRID As String
        Get
            Return Dataservice.TT_SHOWGRID
        End Get
    End Property

    Public ReadOnly Property TT_SHOWMODIFIERS As String
        Get
            Return Dataservice.TT_SHOWMODIFIERS
        End Get
    End Property

    Public ReadOnly Property TT_SHOWNAME As String
        Get
            Return Dataservice.TT_SHOWNAME
        End Get
    End Property

    ''' <summary>
    ''' The four shutdown texts, TT_SHUTDOWN, TT_SHUTDOWNCONFIRMATION, TT_SHUTDOWNPOS and
    ''' TT_SHUTDOWNWINDOWS, each come from their own member, and no getter here shuts anything down.
    ''' </summary>
    Public ReadOnly Property TT_SHUTDOWN As String
        Get
            Return Dataservice.TT_SHUTDOWN
        End Get
    End Property

    Public ReadOnly Property TT_SHUTDOWNCONFIRMATION As String
        Get
            Return Dataservice.TT_SHUTDOWNCONFIRMATION
        End Get
    End Property

    Public ReadOnly Property TT_SHUTDOWNPOS As String
        Get
            Return Dataservice.TT_SHUTDOWNPOS
        End Get
    End Property

    Public ReadOnly Property TT_SHUTDOWNWINDOWS As String
        Get
            Return Dataservice.TT_SHUTDOWNWINDOWS
        End Get
    End Property

    Public ReadOnly Property TT_SIGNATURE As String
        Get
            Return Dataservice.TT_SIGNATURE
        End Get
    End Property

    ''' <summary>
    ''' TT_SIGNATUREIMAGE is typed String like the rest and holds no image data. An image source
    ''' would need a different property.
    ''' </summary>
    Public ReadOnly Property TT_SIGNATUREIMAGE As String
        Get
            Return Dataservice.TT_SIGNATUREIMAGE
        End Get
    End Property

    Public ReadOnly Property TT_SIGNATURESLIP As String
        Get
            Return Dataservice.TT_SIGNATURESLIP
        End Get
    End Property

    Public ReadOnly Property TT_SIGNUP As String
        Get
            Return Dataservice.TT_SIGNUP
        End Get
    End Property

    ''' <summary>
    ''' TT_SMS is separate from TT_SENDSMS, so the bare word and the action text can be translated
    ''' independently.
    ''' </summary>
    Public ReadOnly Property TT_SMS As String
        Get
            Return Dataservice.TT_SMS
        End Get
    End Property

    Public ReadOnly Property TT_SOLDBY As String
        Get
            Return Dataservice.TT_SOLDBY
        End Get
    End Property

    Public ReadOnly Property TT_SORT As String
        Get
            Return Dataservice.TT_SORT
        End Get
    End Property

    Public ReadOnly Property TT_SPECIALPRICE As String
        Get
            Return Dataservice.TT_SPECIALPRICE
        End Get
    End Property

    ''' <summary>
    ''' TT_SPLIT, TT_SPLITBYGUEST, TT_SPLITBYITEM and TT_SPLITEVEN are separate. TT_SPLITBYITEM and
    ''' TT_SPLITORDERBYITEM below also differ only by the word ORDER and read different members.
    ''' </summary>
    Public ReadOnly Property TT_SPLIT As String
        Get
            Return Dataservice.TT_SPLIT
        End Get
    End Property

    Public ReadOnly Property TT_SPLITBYGUEST As String
        Get
            Return Dataservice.TT_SPLITBYGUEST
        End Get
    End Property

    Public ReadOnly Property TT_SPLITBYITEM As String
        Get
            Return Dataservice.TT_SPLITBYITEM
        End Get
    End Property

    Public ReadOnly Property TT_SPLITEVEN As String
        Get
            Return Dataservice.TT_SPLITEVEN
        End Get
    End Property

    ''' <summary>
    ''' This and the other split-order names that follow are whole prompts rather than single words.
    ''' Their length comes from the translation returned by Dataservice.
    ''' </summary>
    Public ReadOnly Property TT_SPLITORDERBYGUESTCONFIRMATION As String
        Get
            Return Dataservice.TT_SPLITORDERBYGUESTCONFIRMATION
        End Get
    End Property

    Public ReadOnly Property TT_SPLITORDERBYITEM As String
        Get
            Return Dataservice.TT_SPLITORDERBYITEM
        End Get
    End Property

    ''' <summary>
    ''' TT_STARTAMOUNT, TT_SUBSIDYAMOUNT and TT_REMAININGAMOUNT share the AMOUNT ending but are
    ''' unrelated Strings. None of them holds a value to calculate with.
    ''' </summary>
    Public ReadOnly Property TT_STARTAMOUNT As String
        Get
            Return Dataservice.TT_STARTAMOUNT
        End Get
    End Property

    ''' <summary>
    ''' Reading this String changes no startup setting. It is the same one-line pass-through as
    ''' every other getter here.
    ''' </summary>
    Public ReadOnly Property TT_STARTAUTOMATICALLYWITHWINDOWS As String
        Get
            Return Dataservice.TT_STARTAUTOMATICALLYWITHWINDOWS
        End Get
    End Property

    ''' <summary>
    ''' The START family, from TT_STARTDATE to TT_STARTTIME, has ten members, and each reads its own
    ''' source. TT_STARTED and TT_STARTEDBY differ only by the final BY.
    ''' </summary>
    Public ReadOnly Property TT_STARTDATE As String
        Get
            Return Dataservice.TT_STARTDATE
        End Get
    End Property

    Public ReadOnly Property TT_STARTED As String
        Get
            Return Dataservice.TT_STARTED
        End Get
    End Property

    Public ReadOnly Property TT_STARTEDBY As String
        Get
            Return Dataservice.TT_STARTEDBY
        End Get
    End Property

    Public ReadOnly Property TT_STARTNEW As String
        Get
            Return Dataservice.TT_STARTNEW
        End Get
    End Property

    Public ReadOnly Property TT_STARTNEWBARTAB As String
        Get
            Return Dataservice.TT_STARTNEWBARTAB
        End Get
    End Property

    Public ReadOnly Property TT_STARTNEWORDER As String
        Get
            Return Dataservice.TT_STARTNEWORDER
        End Get
    End Property

    Public ReadOnly Property TT_STARTNOW As String
        Get
            Return Dataservice.TT_STARTNOW
        End Get
    End Property

    Public ReadOnly Property TT_STARTOVER As String
        Get
            Return Dataservice.TT_STARTOVER
        End Get
    End Property

    Public ReadOnly Property TT_STARTTAB As String
        Get
            Return Dataservice.TT_STARTTAB
        End Get
    End Property

    Public ReadOnly Property TT_STARTTIME As String
        Get
            Return Dataservice.TT_STARTTIME
        End Get
    End Property

    ''' <summary>
    ''' TT_STAT and TT_STATUS are different properties. A binding on TT_STAT finds its own short
    ''' text and will not fall through to TT_STATUS.
    ''' </summary>
    Public ReadOnly Property TT_STAT As String
        Get
            Return Dataservice.TT_STAT
        End Get
    End Property

    Public ReadOnly Property TT_STATIONID As String
        Get
            Return Dataservice.TT_STATIONID
        End Get
    End Property

    Public ReadOnly Property TT_STATUS As String
        Get
            Return Dataservice.TT_STATUS
        End Get
    End Property

    ''' <summary>
    ''' TT_STOPTIMER and TT_STOPTIMERS differ by a final S. TT_STOPTIMERCANNOTRESTART and
    ''' TT_STOPTIMERCONFIRMATION are two further separate texts, and no timer is touched by any of
    ''' them.
    ''' </summary>
    Public ReadOnly Property TT_STOPTIMER As String
        Get
            Return Dataservice.TT_STOPTIMER
        End Get
    End Property

    Public ReadOnly Property TT_STOPTIMERCANNOTRESTART As String
        Get
            Return Dataservice.TT_STOPTIMERCANNOTRESTART
        End Get
    End Property

    Public ReadOnly Property TT_STOPTIMERCONFIRMATION As String
        Get
            Return Dataservice.TT_STOPTIMERCONFIRMATION
        End Get
    End Property

    Public ReadOnly Property TT_STOPTIMERS As String
        Get
            Return Dataservice.TT_STOPTIMERS
        End Get
    End Property

    ''' <summary>
    ''' TT_STREET and TT_STREETNUMBER are independent texts, so a label bound to one is unaffected
    ''' by changes to the other's source.
    ''' </summary>
    Public ReadOnly Property TT_STREET As String
        Get
            Return Dataservice.TT_STREET
        End Get
    End Property

    Public ReadOnly Property TT_STREETNUMBER As String
        Get
            Return Dataservice.TT_STREETNUMBER
        End Get
    End Property

    ''' <summary>
    ''' TT_SUBHEADER and TT_SUBJECT are unrelated members that happen to sit next to each other in
    ''' this list.
    ''' </summary>
    Public ReadOnly Property TT_SUBHEADER As String
        Get
            Return Dataservice.TT_SUBHEADER
        End Get
    End Property

    Public ReadOnly Property TT_SUBJECT As String
        Get
            Return Dataservice.TT_SUBJECT
        End Get
    End Property

    ''' <summary>
    ''' TT_SUBMIT, TT_SUBMITANDSETTLE, TT_SUBMITONLY and TT_SUBMITORDERERROR each read their own
    ''' member. Reading them submits nothing.
    ''' </summary>
    Public ReadOnly Property TT_SUBMIT As String
        Get
            Return Dataservice.TT_SUBMIT
        End Get
    End Property

    Public ReadOnly Property TT_SUBMITANDSETTLE As String
        Get
            Return Dataservice.TT_SUBMITANDSETTLE
        End Get
    End Property

    Public ReadOnly Property TT_SUBMITONLY As String
        Get
            Return Dataservice.TT_SUBMITONLY
        End Get
    End Property

    Public ReadOnly Property TT_SUBMITORDERERROR As String
        Get
            Return Dataservice.TT_SUBMITORDERERROR
        End Get
    End Property

    Public ReadOnly Property TT_SUBMITSERIALNUMBERREQUEST As String
        Get
            Return Dataservice.TT_SUBMITSERIALNUMBERREQUEST
        End Get
    End Property

    Public ReadOnly Property TT_SUBSIDYAMOUNT As String
        Get
            Return Dataservice.TT_SUBSIDYAMOUNT
        End Get
    End Property

    Public ReadOnly Property TT_SUBTOTAL As String
        Get
            Return Dataservice.TT_SUBTOTAL
        End Get
    End Property

    Public ReadOnly Property TT_SUMMARY As String
        Get
            Return Dataservice.TT_SUMMARY
        End Get
    End Property

    ''' <summary>
    ''' TT_SURCHARGE, TT_SURCHARGEDETAILS and TT_SURCHARGES are three texts. The singular and plural
    ''' differ only by S, so typos in a binding land on the other.
    ''' </summary>
    Public ReadOnly Property TT_SURCHARGE As String
        Get
            Return Dataservice.TT_SURCHARGE
        End Get
    End Property

    Public ReadOnly Property TT_SURCHARGEDETAILS As String
        Get
            Return Dataservice.TT_SURCHARGEDETAILS
        End Get
    End Property

    Public ReadOnly Property TT_SURCHARGES As String
        Get
            Return Dataservice.TT_SURCHARGES
        End Get
    End Property

    ''' <summary>
    ''' TT_SWIPE_CARD and TT_SWIPECARD are two separate members, and each reads its own Dataservice
    ''' member. The underscore is part of the name, so the two can hold different texts. Dropping
    ''' one in favour of the other changes what its bindings display.
    ''' </summary>
    Public ReadOnly Property TT_SWIPE_CARD As String
        Get
            Return Dataservice.TT_SWIPE_CARD
        End Get
    End Property

    ''' <summary>
    ''' This is a separate member from TT_SWIPE_CARD above. TT_SWIPETHECARD and the two longer swipe
    ''' prompts below also each return their own text.
    ''' </summary>
    Public ReadOnly Property TT_SWIPECARD As String
        Get
            Return Dataservice.TT_SWIPECARD
        End Get
    End Property

    ''' <summary>
    ''' This returns a prompt String only. Reading it starts no transaction and reads no card.
    ''' </summary>
    Public ReadOnly Property TT_SWIPECARDSTARTTRANSACTION As String
        Get
            Return Dataservice.TT_SWIPECARDSTARTTRANSACTION
        End Get
    End Property

    ''' <summary>
    ''' TT_SWIPED is separate from the swipe prompts around it. Changing its source affects only the
    ''' views bound to TT_SWIPED.
    ''' </summary>
    Public ReadOnly Property TT_SWIPED As String
        Get
            Return Dataservice.TT_SWIPED
        End Get
    End Property

    Public ReadOnly Property TT_SWIPETHECARD As String
        Get
            Return Dataservice.TT_SWIPETHECARD
        End Get
    End Property

    Public ReadOnly Property TT_SWIPETHECARDORENTERTHECARDNUMBER As String
        Get
            Return Dataservice.TT_SWIPETHECARDORENTERTHECARDNUMBER
        End Get
    End Property

    Public ReadOnly Property TT_SWIPETHELOYALTYCARDORENTERTHENUMBER As String
        Get
            Return Dataservice.TT_SWIPETHELOYALTYCARDORENTERTHENUMBER
        End Get
    End Property

    Public ReadOnly Property TT_SYSTEM As String
        Get
            Return Dataservice.TT_SYSTEM
        End Get
    End Property

    ''' <summary>
    ''' TT_TAB, TT_TABS, TT_TABLE, TT_TABLES, TT_TABLENAME, TT_TABLESTATUS and TT_TABLETID are all
    ''' separate. Several differ by a single letter, so a mistyped path can resolve to a neighbour
    ''' and show the wrong word without any binding error.
    ''' </summary>
    Public ReadOnly Property TT_TAB As String
        Get
            Return Dataservice.TT_TAB
        End Get
    End Property

    Public ReadOnly Property TT_TABLE As String
        Get
            Return Dataservice.TT_TABLE
        End Get
    End Property

    Public ReadOnly Property TT_TABLENAME As String
        Get
            Return Dataservice.TT_TABLENAME
        End Get
    End Property

    ''' <summary>
    ''' TT_TABLENOTINUSEMESSAGE is a whole message and is separate from TT_TABLESTATUS. Nothing here
    ''' inserts a table name into it.
    ''' </summary>
    Public ReadOnly Property TT_TABLENOTINUSEMESSAGE As String
        Get
            Return Dataservice.TT_TABLENOTINUSEMESSAGE
        End Get
    End Property

    Public ReadOnly Property TT_TABLES As String
        Get
            Return Dataservice.TT_TABLES
        End Get
    End Property

    Public ReadOnly Property TT_TABLESETTINGS As String
        Get
            Return Dataservice.TT_TABLESETTINGS
        End Get
    End Property

    Public ReadOnly Property TT_TABLESTATUS As String
        Get
            Return Dataservice.TT_TABLESTATUS
        End Get
    End Property

    Public ReadOnly Property TT_TABLETID As String
        Get
            Return Dataservice.TT_TABLETID
        End Get
    End Property

    Public ReadOnly Property TT_TABLETSETTINGS As String
        Get
            Return Dataservice.TT_TABLETSETTINGS
        End Get
    End Property

    Public ReadOnly Property TT_TABS As String
        Get
            Return Dataservice.TT_TABS
        End Get
    End Property

    ''' <summary>
    ''' TT_TAX, TT_TAXABLE, TT_TAXEXEMPT, TT_TAXRATE and TT_TAXSTATUS are Strings from Dataservice.
    ''' TT_TAXRATE holds no rate to compute with, and no tax is worked out in this file.
    ''' </summary>
    Public ReadOnly Property TT_TAX As String
        Get
            Return Dataservice.TT_TAX
        End Get
    End Property

    Public ReadOnly Property TT_TAXABLE As String
        Get
            Return Dataservice.TT_TAXABLE
        End Get
    End Property

    Public ReadOnly Property TT_TAXEXEMPT As String
        Get
            Return Dataservice.TT_TAXEXEMPT
        End Get
    End Property

    Public ReadOnly Property TT_TAXRATE As String
        Get
            Return Dataservice.TT_TAXRATE
        End Get
    End Property

    Public ReadOnly Property TT_TAXSTATUS As String
        Get
            Return Dataservice.TT_TAXSTATUS
        End Get
    End Property

    ''' <summary>
    ''' Reading TT_THEME applies no theme. It returns the Dataservice text like every other getter.
    ''' </summary>
    Public ReadOnly Property TT_THEME As String
        Get
            Return Dataservice.TT_THEME
        End Get
    End Property

    ''' <summary>
    ''' Mixed case as well, so the casing rule for binding paths applies. This property name can
    ''' only be written as TT_TheOrderCanBeSettledByRunningEndShiftOnTheManagerScreen in a binding.
    ''' </summary>
    Public ReadOnly Property TT_TheOrderCanBeSettledByRunningEndShiftOnTheManagerScreen As String
        Get
            Return Dataservice.TT_TheOrderCanBeSettledByRunningEndShiftOnTheManagerScreen
        End Get
    End Property

    ''' <summary>
    ''' Like TT_THISSETTINGCANBEACCESSEDINMANAGERSYSTEM and
    ''' TT_THISSETTINGCANBEACCESSEDINORDERENTRYINFO below, this returns a whole sentence. Its length
    ''' is set by the translated text in Dataservice, not by anything here.
    ''' </summary>
    Public ReadOnly Property TT_THEORIGINALORDERISVOIDEDANDANEWORDERISSAVEDFOREACHGUEST As String
        Get
            Return Dataservice.TT_THEORIGINALORDERISVOIDEDANDANEWORDERISSAVEDFOREACHGUEST
        End Get
    End Property

    Public ReadOnly Property TT_THISSETTINGCANBEACCESSEDINMANAGERSYSTEM As String
        Get
            Return Dataservice.TT_THISSETTINGCANBEACCESSEDINMANAGERSYSTEM
        End Get
    End Property

    Public ReadOnly Property TT_THISSETTINGCANBEACCESSEDINORDERENTRYINFO As String
        Get
            Return Dataservice.TT_THISSETTINGCANBEACCESSEDINORDERENTRYINFO
        End Get
    End Property


    ''' <summary>
    ''' Visual Basic names ignore case, so a member called TT_TIME cannot be added beside this one.
    ''' The compiler treats it as a duplicate of TT_Time in this class, and in any other Partial
    ''' declaration of it. Bindings must still use this exact casing, for the same reason as
    ''' TT_SelectTheReasonToVoidOrder.
    ''' </summary>
    Public ReadOnly Property TT_Time As String
        Get
            Return Dataservice.TT_Time
        End Get
    End Property


    ''' <summary>
    ''' TT_TIMEARRIVED, TT_TIMECARD, TT_TIMECLOCK, TT_TIMESHEETACTIVITY and TT_TIMESTARTED are in
    ''' upper case, unlike TT_Time above. Each needs its own exact casing in a binding path.
    ''' </summary>
    Public ReadOnly Property TT_TIMEARRIVED As String
        Get
            Return Dataservice.TT_TIMEARRIVED
        End Get
    End Property

    Public ReadOnly Property TT_TIMECARD As String
        Get
            Return Dataservice.TT_TIMECARD
        End Get
    End Property

    Public ReadOnly Property TT_TIMECLOCK As String
        Get
            Return Dataservice.TT_TIMECLOCK
        End Get
    End Property

    Public ReadOnly Property TT_TIMESHEETACTIVITY As String
        Get
            Return Dataservice.TT_TIMESHEETACTIVITY
        End Get
    End Property

    Public ReadOnly Property TT_TIMESTARTED As String
        Get
            Return Dataservice.TT_TIMESTARTED
        End Get
    End Property

    ''' <summary>
    ''' TT_TIPABLESALES and TT_TIPABLESALESSUMMARY are separate members. The summary text is not the
    ''' shorter text with a word added.
    ''' </summary>
    Public ReadOnly Property TT_TIPABLESALES As String
        Get
            Return Dataservice.TT_TIPABLESALES
        End Get
    End Property

    Public ReadOnly Property TT_TIPABLESALESSUMMARY As String
        Get
            Return Dataservice.TT_TIPABLESALESSUMMARY
        End Get
    End Property

    ''' <summary>
    ''' This message is a fixed text from Dataservice. No list of excluded tips is built or counted
    ''' here.
    ''' </summary>
    Public ReadOnly Property TT_TIPSEXCLUDEDMESSAGE As String
        Get
            Return Dataservice.TT_TIPSEXCLUDEDMESSAGE
        End Get
    End Property

    ''' <summary>
    ''' TT_TIPSPERCENTAGE returns a String and holds no percentage value to compute with.
    ''' </summary>
    Public ReadOnly Property TT_TIPSPERCENTAGE As String
        Get
            Return Dataservice.TT_TIPSPERCENTAGE
        End Get
    End Property

    ''' <summary>
    ''' The name suggests a colour, but the type is String. A foreground or colour property cannot
    ''' take this value directly. It is the last member, so a new name that sorts after it belongs
    ''' in another part of the class.
    ''' </summary>
    Public ReadOnly Property TT_TITLEBARFOREGROUND As String
        Get
            Return Dataservice.TT_TITLEBARFOREGROUND
        End Get
    End Property

End Class
End Namespace
