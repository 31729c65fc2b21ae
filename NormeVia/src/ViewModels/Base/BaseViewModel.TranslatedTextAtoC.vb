' Serves the application's display texts as read-only string properties on the abstract base view
' model, so any view model derived from it can feed them to XAML bindings. The region opens with a
' group of order, permission and device keys, then runs from TT_ACCOUNT to
' TT_CURRENTBUSINESSDAYTRANSACTIONS. Each getter returns the Dataservice member of the same name
' with no caching, formatting or fallback. Dataservice owns the wording, and this class only
' forwards it. ObservableObject, imported here from CommunityToolkit.Mvvm, supplies the
' PropertyChanged event that bindings listen to.
Imports CommunityToolkit.Mvvm.ComponentModel

Namespace ViewModels.Base
    Partial Public MustInherit Class BaseViewModel
        Inherits ObservableObject

#Region "Terms"

        ''' <summary>
        ''' Each property in this region passes through the Dataservice member of the same name, and
        ''' screens reach it by that name written as a string in a binding path. A rename here is
        ''' not caught where the binding is declared; the binding fails quietly at run time. Rename
        ''' the paths together with the property. There is no setter, so a binding cannot write a
        ''' text back, and the texts can only change inside Dataservice.
        ''' </summary>
        Public ReadOnly Property TT_CARDALREADYACTIVATEDUSEADDVALUE As String
            Get
                ' The value is read on every get and never stored here. Once Dataservice holds
                ' texts for another language, the next read returns them. A bound control re-reads
                ' only when PropertyChanged is raised for this name, or with an empty or null name
                ' for all properties. Nothing in this region raises it, so after the texts change
                ' a screen keeps its old labels until that notification is sent, for example
                ' OnPropertyChanged(String.Empty) from ObservableObject.
                Return Dataservice.TT_CARDALREADYACTIVATEDUSEADDVALUE
            End Get
        End Property

        ''' <summary>
        ''' Because the class is MustInherit, a binding context is never an instance of
        ''' BaseViewModel itself. A binding finds this property on whichever derived view model it
        ''' is given, so every derived view model exposes the same keys.
        ''' </summary>
        Public ReadOnly Property TT_PERMISSIONOVERRIDES As String
            Get
                ' TT_PERMISSIONOVERRIDES and TT_PERMISSIONDENIED share a prefix but read separate
                ' members, so editing the wording of one in Dataservice leaves the other
                ' unchanged.
                Return Dataservice.TT_PERMISSIONOVERRIDES
            End Get
        End Property

        ''' <summary>
        ''' None of these properties is Overridable, so a derived view model cannot put its own
        ''' wording into one key for one screen. A screen that needs different text must bind a
        ''' different key.
        ''' </summary>
        Public ReadOnly Property TT_PERMISSIONDENIED As String
            Get
                ' If Dataservice holds Nothing for this member, Nothing is returned as it is. No
                ' fallback such as the key name is substituted, so a bound label simply shows no
                ' text.
                Return Dataservice.TT_PERMISSIONDENIED
            End Get
        End Property

        ''' <summary>
        ''' The property name is only the lookup key. The wording a screen shows comes from
        ''' Dataservice and may differ from it, so shortening the name to match the text would break
        ''' the link to Dataservice and to every binding that uses it.
        ''' </summary>
        Public ReadOnly Property TT_ENTERYOURLOGINCREDENTIALSTOALLOWTHEUSERTOPERFORMTHISACTIONONETIME As String
            Get
                ' Nothing is composed here: the whole sentence is one text from Dataservice. Word
                ' order is left to each language's entry rather than assembled from smaller keys.
                Return Dataservice.TT_ENTERYOURLOGINCREDENTIALSTOALLOWTHEUSERTOPERFORMTHISACTIONONETIME
            End Get
        End Property

        ''' <summary>
        ''' This is a separate key from TT_PERMISSIONDENIED above. Both are read independently, so a
        ''' screen showing both needs a binding for each.
        ''' </summary>
        Public ReadOnly Property TT_THELOGGEDINUSERDOESNOTHAVEPERMISSIONTOPERFORMTHISACTION As String
            Get
                ' The property must stay Public for a binding path to find it. With narrower
                ' access the binding resolves nothing, just as it does with a wrong name.
                Return Dataservice.TT_THELOGGEDINUSERDOESNOTHAVEPERMISSIONTOPERFORMTHISACTION
            End Get
        End Property

        ''' <summary>
        ''' TT_OVERRIDEREQUIRED and TT_ALLOWOVERRIDE further down are independent members, and this
        ''' class does not keep their wording in step.
        ''' </summary>
        Public ReadOnly Property TT_OVERRIDEREQUIRED As String
            Get
                Return Dataservice.TT_OVERRIDEREQUIRED
            End Get
        End Property

        ''' <summary>
        ''' No item or quantity is consulted here. The result depends only on Dataservice, so it is
        ''' the same string for every row a list binds it to.
        ''' </summary>
        Public ReadOnly Property TT_INSTOCK As String
            Get
                Return Dataservice.TT_INSTOCK
            End Get
        End Property

        Public ReadOnly Property TT_NOTVALIDON As String
            Get
                ' Nothing is appended to this text. Any value shown after it must be joined by the
                ' screen, for example with a binding StringFormat or a second label beside it.
                Return Dataservice.TT_NOTVALIDON
            End Get
        End Property

        Public ReadOnly Property TT_ADJUSTORDERPRICE As String
            Get
                ' No order is read by this getter, so every order a screen shows gets the same
                ' caption.
                Return Dataservice.TT_ADJUSTORDERPRICE
            End Get
        End Property

        Public ReadOnly Property TT_UPDATEORDERREADYTIME As String
            Get
                ' TT_UPDATEORDERREADYTIME and TT_SELECTTHEORDERREADYTIME below read separate
                ' members. A dialog showing both a title and a prompt needs both bindings.
                Return Dataservice.TT_UPDATEORDERREADYTIME
            End Get
        End Property

        Public ReadOnly Property TT_DELIVERYPARTNERFEEDBACK As String
            Get
                Return Dataservice.TT_DELIVERYPARTNERFEEDBACK
            End Get
        End Property

        Public ReadOnly Property TT_SELECTTHEREASONTOCANCELTHEORDER As String
            Get
                ' Cancel and reject reasons use two keys, TT_SELECTTHEREASONTOCANCELTHEORDER and
                ' TT_SELECTTHEREASONTOREJECTTHEORDER. Binding the wrong one shows the other prompt
                ' without any error.
                Return Dataservice.TT_SELECTTHEREASONTOCANCELTHEORDER
            End Get
        End Property

        Public ReadOnly Property TT_SELECTTHEREASONTOREJECTTHEORDER As String
            Get
                Return Dataservice.TT_SELECTTHEREASONTOREJECTTHEORDER
            End Get
        End Property

        Public ReadOnly Property TT_MARKTHEORDERREADY As String
            Get
                Return Dataservice.TT_MARKTHEORDERREADY
            End Get
        End Property

        ''' <summary>
        ''' This is a separate key from TT_MARKTHEORDERREADY. Each returns its own text, and a
        ''' binding to the shorter name does not fall back to this one.
        ''' </summary>
        Public ReadOnly Property TT_MARKTHEORDERREADYFORPICKUP As String
            Get
                Return Dataservice.TT_MARKTHEORDERREADYFORPICKUP
            End Get
        End Property

        Public ReadOnly Property TT_SELECTTHEORDERREADYTIME As String
            Get
                Return Dataservice.TT_SELECTTHEORDERREADYTIME
            End Get
        End Property

        Public ReadOnly Property TT_READYNOW As String
            Get
                ' The text is fixed per language. It does not reflect whether an order is ready,
                ' since no order state exists in this class.
                Return Dataservice.TT_READYNOW
            End Get
        End Property

        Public ReadOnly Property TT_FULFILLMENTISSUES As String
            Get
                Return Dataservice.TT_FULFILLMENTISSUES
            End Get
        End Property

        Public ReadOnly Property TT_MANAGEORDER As String
            Get
                Return Dataservice.TT_MANAGEORDER
            End Get
        End Property

        ''' <summary>
        ''' Start and end are two keys, not one text switched by state. This class holds no break
        ''' state, so a control that alternates between them must rebind or use a trigger.
        ''' </summary>
        Public ReadOnly Property TT_STARTBREAK As String
            Get
                Return Dataservice.TT_STARTBREAK
            End Get
        End Property

        Public ReadOnly Property TT_ENDBREAK As String
            Get
                Return Dataservice.TT_ENDBREAK
            End Get
        End Property

        Public ReadOnly Property TT_VERIFICATIONCODE As String
            Get
                ' TT_VERIFICATIONCODE and TT_SELECTTHEDRIVERANDENTERTHEVERIFICATIONCODE are
                ' unrelated members. The longer one is not built by appending to the shorter.
                Return Dataservice.TT_VERIFICATIONCODE
            End Get
        End Property

        Public ReadOnly Property TT_SELECTTHEDRIVERANDENTERTHEVERIFICATIONCODE As String
            Get
                Return Dataservice.TT_SELECTTHEDRIVERANDENTERTHEVERIFICATIONCODE
            End Get
        End Property

        Public ReadOnly Property TT_NEWDEVICEREGISTRATION As String
            Get
                ' The getter returns only a caption. No registration step is started or checked by
                ' reading it.
                Return Dataservice.TT_NEWDEVICEREGISTRATION
            End Get
        End Property

        ''' <summary>
        ''' From here to the end of the region the names run in alphabetical order, ignoring case,
        ''' with few exceptions. TT_CLOSETAB, for one, comes after TT_CLOSEZENRAREX. The entries
        ''' above this one are outside that order, so search the whole region for a name before
        ''' adding it.
        ''' </summary>
        Public ReadOnly Property TT_ACCOUNT As String
            Get
                ' Every derived view model shares this property. A key added in this region
                ' becomes bindable on all screens at once, and a key removed breaks every binding
                ' to it on any screen.
                Return Dataservice.TT_ACCOUNT
            End Get
        End Property

        Public ReadOnly Property TT_ACCOUNTID As String
            Get
                ' TT_ACCOUNTID sorts after TT_ACCOUNT because a name that is a prefix of another
                ' comes first.
                Return Dataservice.TT_ACCOUNTID
            End Get
        End Property

        Public ReadOnly Property TT_ACCOUNTSTATUS As String
            Get
                Return Dataservice.TT_ACCOUNTSTATUS
            End Get
        End Property

        Public ReadOnly Property TT_ACCRUED As String
            Get
                Return Dataservice.TT_ACCRUED
            End Get
        End Property

        Public ReadOnly Property TT_ACCTNUMBER As String
            Get
                Return Dataservice.TT_ACCTNUMBER
            End Get
        End Property

        Public ReadOnly Property TT_ACTIVATE As String
            Get
                ' TT_ACTIVATE and TT_ACTIVATED read separate members. This class has no state to
                ' choose between them, so the choice lies with the screen.
                Return Dataservice.TT_ACTIVATE
            End Get
        End Property

        Public ReadOnly Property TT_ACTIVATED As String
            Get
                Return Dataservice.TT_ACTIVATED
            End Get
        End Property

        Public ReadOnly Property TT_ACTIVETIMERSMESSAGE As String
            Get
                ' The message is returned whole. Nothing here counts timers or inserts a number
                ' into it.
                Return Dataservice.TT_ACTIVETIMERSMESSAGE
            End Get
        End Property

        Public ReadOnly Property TT_ADD As String
            Get
                ' TT_ADD is the prefix of many keys below, yet none is derived from it. Each
                ' longer key is a complete text of its own.
                Return Dataservice.TT_ADD
            End Get
        End Property

        Public ReadOnly Property TT_ADDAMODIFIERTO As String
            Get
                ' The text is returned as it is, with nothing appended. A name or item shown after
                ' it must be supplied by the screen.
                Return Dataservice.TT_ADDAMODIFIERTO
            End Get
        End Property

        Public ReadOnly Property TT_ADDANEWMENUITEMCOUNTER As String
            Get
                ' The caption is all this getter gives. No counter is created or read here.
                Return Dataservice.TT_ADDANEWMENUITEMCOUNTER
            End Get
        End Property

        Public ReadOnly Property TT_ADDANYWAY As String
            Get
                Return Dataservice.TT_ADDANYWAY
            End Get
        End Property

        Public ReadOnly Property TT_ADDEDTOORDER As String
            Get
                ' TT_ADDEDTOORDER and TT_ADDTOORDER further down differ by two letters and are
                ' separate members. A path typed as one silently binds the other's wording, or
                ' nothing if misspelled.
                Return Dataservice.TT_ADDEDTOORDER
            End Get
        End Property

        Public ReadOnly Property TT_ADDGRATUITY As String
            Get
                ' TT_ADDGRATUITY and TT_ADDTIP read separate members, so they may differ in
                ' wording even if a screen uses them for similar buttons.
                Return Dataservice.TT_ADDGRATUITY
            End Get
        End Property

        Public ReadOnly Property TT_ADDITIONALPAYMENT As String
            Get
                Return Dataservice.TT_ADDITIONALPAYMENT
            End Get
        End Property

        Public ReadOnly Property TT_ADDNAME As String
            Get
                Return Dataservice.TT_ADDNAME
            End Get
        End Property

        Public ReadOnly Property TT_ADDNEW As String
            Get
                ' TT_ADDNEW sorts before TT_ADDNOTE because E precedes O at the fifth letter after
                ' the prefix.
                Return Dataservice.TT_ADDNEW
            End Get
        End Property

        Public ReadOnly Property TT_ADDNOTE As String
            Get
                Return Dataservice.TT_ADDNOTE
            End Get
        End Property

        ''' <summary>
        ''' This is a separate key from TT_ADDNOTE. Each reads its own Dataservice member, so
        ''' merging the two would change the text on every screen bound to the one removed.
        ''' </summary>
        Public ReadOnly Property TT_ADDNOTES As String
            Get
                Return Dataservice.TT_ADDNOTES
            End Get
        End Property

        Public ReadOnly Property TT_ADDRESS As String
            Get
                ' This region declares TT_ADDRESSLINE2 and TT_ADDRESSLINE3 but no TT_ADDRESSLINE1.
                ' Check that a line-one key exists before binding a path with that name.
                Return Dataservice.TT_ADDRESS
            End Get
        End Property

        Public ReadOnly Property TT_ADDRESSLINE2 As String
            Get
                Return Dataservice.TT_ADDRESSLINE2
            End Get
        End Property

        Public ReadOnly Property TT_ADDRESSLINE3 As String
            Get
                Return Dataservice.TT_ADDRESSLINE3
            End Get
        End Property

        Public ReadOnly Property TT_ADDRESSNOTES As String
            Get
                ' TT_ADDRESSNOTES is a separate member from TT_ADDNOTE and TT_ADDNOTES above.
                Return Dataservice.TT_ADDRESSNOTES
            End Get
        End Property

        Public ReadOnly Property TT_ADDROUND As String
            Get
                ' The key name is used as it stands, and a binding path must repeat it exactly.
                Return Dataservice.TT_ADDROUND
            End Get
        End Property

        Public ReadOnly Property TT_ADDTIP As String
            Get
                Return Dataservice.TT_ADDTIP
            End Get
        End Property

        Public ReadOnly Property TT_ADDTOORDER As String
            Get
                Return Dataservice.TT_ADDTOORDER
            End Get
        End Property

        Public ReadOnly Property TT_ADDVALUE As String
            Get
                Return Dataservice.TT_ADDVALUE
            End Get
        End Property

        ''' <summary>
        ''' This is a separate key from TT_ADDVALUE. Each reads its own member, so one label can
        ''' change without the other.
        ''' </summary>
        Public ReadOnly Property TT_ADDVALUETOTAL As String
            Get
                Return Dataservice.TT_ADDVALUETOTAL
            End Get
        End Property

        Public ReadOnly Property TT_ADJUSTTIP As String
            Get
                ' TT_ADJUSTTIP is separate from TT_ADDTIP, and neither text changes when the other
                ' is edited in Dataservice.
                Return Dataservice.TT_ADJUSTTIP
            End Get
        End Property

        Public ReadOnly Property TT_ADULT As String
            Get
                Return Dataservice.TT_ADULT
            End Get
        End Property

        ''' <summary>
        ''' Singular and plural are separate keys, and this class holds no count. The screen decides
        ''' which of TT_ADULT and TT_ADULTS to bind.
        ''' </summary>
        Public ReadOnly Property TT_ADULTS As String
            Get
                Return Dataservice.TT_ADULTS
            End Get
        End Property

        Public ReadOnly Property TT_AGE As String
            Get
                ' TT_AGE returns a label only. No age is computed or checked by this getter.
                Return Dataservice.TT_AGE
            End Get
        End Property

        Public ReadOnly Property TT_AGEVERIFICATIONREQUIRED As String
            Get
                ' Whether verification applies is not decided here. The getter returns the message
                ' text whatever the order or item.
                Return Dataservice.TT_AGEVERIFICATIONREQUIRED
            End Get
        End Property

        ''' <summary>
        ''' VB names are not case-sensitive, so a TT_ALL cannot be declared beside this property,
        ''' and Dataservice.TT_All resolves whatever case Dataservice uses. A Xamarin.Forms binding
        ''' path is matched with its exact case, though, so XAML must say TT_All, the casing
        ''' declared here. Normalizing the case of this or the other mixed-case names breaks those
        ''' paths without a compile error.
        ''' </summary>
        Public ReadOnly Property TT_All As String
            Get
                Return Dataservice.TT_All
            End Get
        End Property

        Public ReadOnly Property TT_ALLITEMSSHOWN As String
            Get
                Return Dataservice.TT_ALLITEMSSHOWN
            End Get
        End Property

        Public ReadOnly Property TT_ALLOWADDITIONALITEM As String
            Get
                ' The caption is independent of TT_ALLOWOVERRIDE, which follows it, despite the
                ' shared ALLOW prefix.
                Return Dataservice.TT_ALLOWADDITIONALITEM
            End Get
        End Property

        Public ReadOnly Property TT_ALLOWOVERRIDE As String
            Get
                Return Dataservice.TT_ALLOWOVERRIDE
            End Get
        End Property

        ''' <summary>
        ''' TT_ALLITEMSSHOWN, TT_ALLPLUITEMSSHOWN and TT_ALLSKUITEMSSHOWN are three separate keys.
        ''' Each returns its own text, and none is derived from another.
        ''' </summary>
        Public ReadOnly Property TT_ALLPLUITEMSSHOWN As String
            Get
                Return Dataservice.TT_ALLPLUITEMSSHOWN
            End Get
        End Property

        Public ReadOnly Property TT_ALLSKUITEMSSHOWN As String
            Get
                Return Dataservice.TT_ALLSKUITEMSSHOWN
            End Get
        End Property

        Public ReadOnly Property TT_ALLSTATIONS As String
            Get
                ' TT_ALLSTATIONS and TT_ALLSTATIONSALLDRAWERS are separate members, and the longer
                ' text does not contain the shorter as a bound piece.
                Return Dataservice.TT_ALLSTATIONS
            End Get
        End Property

        Public ReadOnly Property TT_ALLSTATIONSALLDRAWERS As String
            Get
                Return Dataservice.TT_ALLSTATIONSALLDRAWERS
            End Get
        End Property

        ''' <summary>
        ''' Mixed case, like TT_All. It is a separate key from TT_All, not a longer form of it.
        ''' </summary>
        Public ReadOnly Property TT_AllTypes As String
            Get
                Return Dataservice.TT_AllTypes
            End Get
        End Property

        Public ReadOnly Property TT_ALLUSERS As String
            Get
                ' TT_ALLUSERS sorts after TT_AllTypes because the order ignores case and U follows
                ' T.
                Return Dataservice.TT_ALLUSERS
            End Get
        End Property

        Public ReadOnly Property TT_ALTERNATEPHONE As String
            Get
                ' Only the caption is served here; no phone value passes through this class.
                Return Dataservice.TT_ALTERNATEPHONE
            End Get
        End Property

        Public ReadOnly Property TT_AM As String
            Get
                Return Dataservice.TT_AM
            End Get
        End Property

        Public ReadOnly Property TT_AMOUNT As String
            Get
                ' TT_AMOUNT and TT_AMOUNTTENDERED are distinct members, and neither is built from
                ' the other.
                Return Dataservice.TT_AMOUNT
            End Get
        End Property

        Public ReadOnly Property TT_AMOUNTTENDERED As String
            Get
                ' TT_AMOUNTTENDERED is a third key beside the LOCAL and FOREIGN forms. A screen
                ' that shows a single tendered amount may bind this one instead of either of
                ' those.
                Return Dataservice.TT_AMOUNTTENDERED
            End Get
        End Property

        Public ReadOnly Property TT_AMOUNTTENDEREDFOREIGN As String
            Get
                Return Dataservice.TT_AMOUNTTENDEREDFOREIGN
            End Get
        End Property

        ''' <summary>
        ''' TT_AMOUNTTENDEREDLOCAL and TT_AMOUNTTENDEREDFOREIGN above are separate labels. A screen
        ''' that shows both amounts needs both keys, and dropping either leaves that amount without
        ''' a caption.
        ''' </summary>
        Public ReadOnly Property TT_AMOUNTTENDEREDLOCAL As String
            Get
                Return Dataservice.TT_AMOUNTTENDEREDLOCAL
            End Get
        End Property

        Public ReadOnly Property TT_AMOUNTTOMYHOUSEACCOUNT As String
            Get
                ' The key is read whole. No account data is looked up, so the caption is the same
                ' for every customer.
                Return Dataservice.TT_AMOUNTTOMYHOUSEACCOUNT
            End Get
        End Property

        Public ReadOnly Property TT_ANYTABLE As String
            Get
                Return Dataservice.TT_ANYTABLE
            End Get
        End Property

        Public ReadOnly Property TT_APPLICATIONTHEME As String
            Get
                ' Only the caption is returned. The theme itself is neither read nor changed by
                ' this property.
                Return Dataservice.TT_APPLICATIONTHEME
            End Get
        End Property

        Public ReadOnly Property TT_ARCHIVED As String
            Get
                Return Dataservice.TT_ARCHIVED
            End Get
        End Property

        Public ReadOnly Property TT_ARRIVALTIME As String
            Get
                Return Dataservice.TT_ARRIVALTIME
            End Get
        End Property

        Public ReadOnly Property TT_ASKTHECUSTOMERTODOWNLOADTHEAPPANDSIGNUPORCLICKSIGNUPBELOW As String
            Get
                ' The full instruction is one stored text. Shortening the key to something tidier
                ' would break every binding path that spells it out.
                Return Dataservice.TT_ASKTHECUSTOMERTODOWNLOADTHEAPPANDSIGNUPORCLICKSIGNUPBELOW
            End Get
        End Property

        Public ReadOnly Property TT_ASSIGNTONEXTGUEST As String
            Get
                Return Dataservice.TT_ASSIGNTONEXTGUEST
            End Get
        End Property

        Public ReadOnly Property TT_AT As String
            Get
                ' A short key shares no member with longer keys that contain it, such as
                ' TT_CLOCKEDINAT. Each is read separately, and nothing is appended to this one.
                Return Dataservice.TT_AT
            End Get
        End Property

        Public ReadOnly Property TT_ATLEASTONEADDRESSISREQUIRED As String
            Get
                ' Only the message text comes from here. Whether any address exists is not checked
                ' in this getter.
                Return Dataservice.TT_ATLEASTONEADDRESSISREQUIRED
            End Get
        End Property

        Public ReadOnly Property TT_AUTHCODE As String
            Get
                Return Dataservice.TT_AUTHCODE
            End Get
        End Property

        Public ReadOnly Property TT_AUTHORIZEDAMOUNT As String
            Get
                ' TT_AUTHORIZEDAMOUNT and TT_AUTHCODE above are separate members despite the
                ' shared AUTH prefix.
                Return Dataservice.TT_AUTHORIZEDAMOUNT
            End Get
        End Property

        Public ReadOnly Property TT_AUTOMATIC As String
            Get
                Return Dataservice.TT_AUTOMATIC
            End Get
        End Property

        Public ReadOnly Property TT_AUTOMATICGRATUITY As String
            Get
                ' TT_AUTOMATIC, TT_AUTOMATICGRATUITY and TT_AUTOMATICGRATUITYSETTINGS are three
                ' members, each a whole text.
                Return Dataservice.TT_AUTOMATICGRATUITY
            End Get
        End Property

        Public ReadOnly Property TT_AUTOMATICGRATUITYSETTINGS As String
            Get
                Return Dataservice.TT_AUTOMATICGRATUITYSETTINGS
            End Get
        End Property

        Public ReadOnly Property TT_AUTOMATICSTARTUPDESCRIPTION As String
            Get
                Return Dataservice.TT_AUTOMATICSTARTUPDESCRIPTION
            End Get
        End Property

        Public ReadOnly Property TT_AUTOMATICSTARTUPDISABLED As String
            Get
                ' Enabled and disabled texts are separate keys. No setting is read here, so
                ' showing the one that matches the current state is the screen's job.
                Return Dataservice.TT_AUTOMATICSTARTUPDISABLED
            End Get
        End Property

        Public ReadOnly Property TT_AUTOMATICSTARTUPENABLED As String
            Get
                Return Dataservice.TT_AUTOMATICSTARTUPENABLED
            End Get
        End Property

        Public ReadOnly Property TT_AVAILABLE As String
            Get
                ' TT_AVAILABLE, TT_AVAILABLEBALANCE and TT_AVAILABLEBONUS read three separate
                ' members.
                Return Dataservice.TT_AVAILABLE
            End Get
        End Property

        Public ReadOnly Property TT_AVAILABLEBALANCE As String
            Get
                Return Dataservice.TT_AVAILABLEBALANCE
            End Get
        End Property

        Public ReadOnly Property TT_AVAILABLEBONUS As String
            Get
                Return Dataservice.TT_AVAILABLEBONUS
            End Get
        End Property

        Public ReadOnly Property TT_AVERAGE As String
            Get
                ' Only labels are returned by the AVERAGE keys. No average is computed in this
                ' class.
                Return Dataservice.TT_AVERAGE
            End Get
        End Property

        Public ReadOnly Property TT_AVERAGEDURATION As String
            Get
                Return Dataservice.TT_AVERAGEDURATION
            End Get
        End Property

        Public ReadOnly Property TT_AVERAGEORDER As String
            Get
                Return Dataservice.TT_AVERAGEORDER
            End Get
        End Property

        Public ReadOnly Property TT_BACK As String
            Get
                ' TT_BACK, TT_BACKTOLIST and TT_BACKTOMENU read separate members. A navigation
                ' button bound to one does not follow wording changes to the others.
                Return Dataservice.TT_BACK
            End Get
        End Property

        Public ReadOnly Property TT_BACKGROUNDEND As String
            Get
                ' TT_BACKGROUNDEND sorts before TT_BACKGROUNDSTART because E precedes S, and the
                ' two are independent keys.
                Return Dataservice.TT_BACKGROUNDEND
            End Get
        End Property

        Public ReadOnly Property TT_BACKGROUNDSTART As String
            Get
                Return Dataservice.TT_BACKGROUNDSTART
            End Get
        End Property

        Public ReadOnly Property TT_BACKOFFICE As String
            Get
                Return Dataservice.TT_BACKOFFICE
            End Get
        End Property

        Public ReadOnly Property TT_BACKSPACEBUTTON As String
            Get
                ' The key carries BUTTON in its name, but like every other key it returns a plain
                ' string. Any button styling comes from the screen.
                Return Dataservice.TT_BACKSPACEBUTTON
            End Get
        End Property

        Public ReadOnly Property TT_BACKTOLIST As String
            Get
                Return Dataservice.TT_BACKTOLIST
            End Get
        End Property

        Public ReadOnly Property TT_BACKTOMENU As String
            Get
                Return Dataservice.TT_BACKTOMENU
            End Get
        End Property

        Public ReadOnly Property TT_BADGEID As String
            Get
                Return Dataservice.TT_BADGEID
            End Get
        End Property

        Public ReadOnly Property TT_BALANCE As String
            Get
                Return Dataservice.TT_BALANCE
            End Get
        End Property

        Public ReadOnly Property TT_BALANCEDUE As String
            Get
                ' TT_BALANCEDUE is not TT_BALANCE with text appended. It is a separate member.
                Return Dataservice.TT_BALANCEDUE
            End Get
        End Property

        Public ReadOnly Property TT_BANK As String
            Get
                Return Dataservice.TT_BANK
            End Get
        End Property

        Public ReadOnly Property TT_BANKREPORT As String
            Get
                ' TT_BANKREPORT reads its own member, so renaming the report title does not touch
                ' TT_BANK.
                Return Dataservice.TT_BANKREPORT
            End Get
        End Property

        Public ReadOnly Property TT_BARCODE As String
            Get
                Return Dataservice.TT_BARCODE
            End Get
        End Property

        Public ReadOnly Property TT_BARITEMSALESREPORT As String
            Get
                Return Dataservice.TT_BARITEMSALESREPORT
            End Get
        End Property

        Public ReadOnly Property TT_BARMENU As String
            Get
                Return Dataservice.TT_BARMENU
            End Get
        End Property

        Public ReadOnly Property TT_BARTAB As String
            Get
                ' TT_BARTAB and the mixed-case TT_BarTabId that follows are different names, not
                ' case variants, so both can be declared side by side.
                Return Dataservice.TT_BARTAB
            End Get
        End Property

        ''' <summary>
        ''' Mixed case, like TT_All; a binding must use this exact casing.
        ''' </summary>
        Public ReadOnly Property TT_BarTabId As String
            Get
                Return Dataservice.TT_BarTabId
            End Get
        End Property

        Public ReadOnly Property TT_BARTABLIMIT As String
            Get
                ' TT_BARTABLIMIT, TT_BARTABOPTIONS and TT_BARTABS sort by their fifth letter and
                ' later. L, O and S fall in that order.
                Return Dataservice.TT_BARTABLIMIT
            End Get
        End Property

        Public ReadOnly Property TT_BARTABOPTIONS As String
            Get
                Return Dataservice.TT_BARTABOPTIONS
            End Get
        End Property

        Public ReadOnly Property TT_BARTABS As String
            Get
                Return Dataservice.TT_BARTABS
            End Get
        End Property

        Public ReadOnly Property TT_BATCH As String
            Get
                ' TT_BATCH and TT_BATCHSETTLEMENT are separate members.
                Return Dataservice.TT_BATCH
            End Get
        End Property

        Public ReadOnly Property TT_BATCHSETTLEMENT As String
            Get
                Return Dataservice.TT_BATCHSETTLEMENT
            End Get
        End Property

        Public ReadOnly Property TT_BEVERAGESELECTIONREQUIRED As String
            Get
                Return Dataservice.TT_BEVERAGESELECTIONREQUIRED
            End Get
        End Property

        Public ReadOnly Property TT_BEVERAGESELECTIONREQUIREDFOR As String
            Get
                ' The FOR form ends open. Nothing is appended here, so the item named after it
                ' must be joined by the screen.
                Return Dataservice.TT_BEVERAGESELECTIONREQUIREDFOR
            End Get
        End Property

        Public ReadOnly Property TT_BLOCK As String
            Get
                Return Dataservice.TT_BLOCK
            End Get
        End Property

        Public ReadOnly Property TT_BLOCKNUMBER As String
            Get
                ' TT_BLOCK and TT_BLOCKNUMBER read separate members. A caption for the number
                ' field should bind the longer key.
                Return Dataservice.TT_BLOCKNUMBER
            End Get
        End Property

        Public ReadOnly Property TT_BONUSTODATE As String
            Get
                Return Dataservice.TT_BONUSTODATE
            End Get
        End Property

        Public ReadOnly Property TT_BULKITEMWEIGHTENTRY As String
            Get
                ' TT_BULKITEMWEIGHTENTRY, TT_CANCELWEIGHTENTRY and TT_CHANGEWEIGHT all mention
                ' weight, but each reads its own member, and no weight value passes through them.
                Return Dataservice.TT_BULKITEMWEIGHTENTRY
            End Get
        End Property

        Public ReadOnly Property TT_BUSINESSNAME As String
            Get
                Return Dataservice.TT_BUSINESSNAME
            End Get
        End Property

        Public ReadOnly Property TT_CALLAVOICENUMBERFORAUTHORIZATION As String
            Get
                ' The instruction is stored whole. Any number the screen shows with it comes from
                ' elsewhere, not from this property.
                Return Dataservice.TT_CALLAVOICENUMBERFORAUTHORIZATION
            End Get
        End Property

        Public ReadOnly Property TT_CALLCENTER As String
            Get
                Return Dataservice.TT_CALLCENTER
            End Get
        End Property

        Public ReadOnly Property TT_CALLCENTERMESSAGES As String
            Get
                ' TT_CALLCENTER, TT_CALLCENTERMESSAGES and TT_CALLCENTERORDER are three members,
                ' none derived from another.
                Return Dataservice.TT_CALLCENTERMESSAGES
            End Get
        End Property

        Public ReadOnly Property TT_CALLCENTERORDER As String
            Get
                Return Dataservice.TT_CALLCENTERORDER
            End Get
        End Property

        Public ReadOnly Property TT_CANCEL As String
            Get
                Return Dataservice.TT_CANCEL
            End Get
        End Property

        Public ReadOnly Property TT_CANCELAMOUNT As String
            Get
                ' TT_CANCELAMOUNT is a caption only, and no amount is read or checked by its
                ' getter.
                Return Dataservice.TT_CANCELAMOUNT
            End Get
        End Property

        ''' <summary>
        ''' This is a separate key from TT_CANCEL, and the two can hold different wording. Keep both
        ''' while anything binds either.
        ''' </summary>
        Public ReadOnly Property TT_CANCELBUTTON As String
            Get
                Return Dataservice.TT_CANCELBUTTON
            End Get
        End Property

        Public ReadOnly Property TT_CANCELCLOCKOUT As String
            Get
                ' Each CANCEL key from here to TT_CANCELWEIGHTENTRY is a whole text of its own,
                ' not TT_CANCEL joined with another key. Changing TT_CANCEL alters none of them.
                Return Dataservice.TT_CANCELCLOCKOUT
            End Get
        End Property

        Public ReadOnly Property TT_CANCELDELIVERY As String
            Get
                Return Dataservice.TT_CANCELDELIVERY
            End Get
        End Property

        Public ReadOnly Property TT_CANCELDEPOSIT As String
            Get
                Return Dataservice.TT_CANCELDEPOSIT
            End Get
        End Property

        Public ReadOnly Property TT_CANCELED As String
            Get
                ' TT_CANCELED is spelled with one L, and a binding path using another spelling
                ' finds no property.
                Return Dataservice.TT_CANCELED
            End Get
        End Property

        Public ReadOnly Property TT_CANCELMANUALCARDENTRY As String
            Get
                Return Dataservice.TT_CANCELMANUALCARDENTRY
            End Get
        End Property

        Public ReadOnly Property TT_CANCELORDER As String
            Get
                Return Dataservice.TT_CANCELORDER
            End Get
        End Property

        Public ReadOnly Property TT_CANCELORDERCONFIRMATION As String
            Get
                ' TT_CANCELORDERCONFIRMATION and TT_CANCELORDERCONFIRMATIONTEXT read separate
                ' members. A confirmation dialog showing a heading and a body needs both.
                Return Dataservice.TT_CANCELORDERCONFIRMATION
            End Get
        End Property

        Public ReadOnly Property TT_CANCELORDERCONFIRMATIONTEXT As String
            Get
                Return Dataservice.TT_CANCELORDERCONFIRMATIONTEXT
            End Get
        End Property

        Public ReadOnly Property TT_CANCELPAYMENT As String
            Get
                Return Dataservice.TT_CANCELPAYMENT
            End Get
        End Property

        Public ReadOnly Property TT_CANCELPAYOUT As String
            Get
                Return Dataservice.TT_CANCELPAYOUT
            End Get
        End Property

        Public ReadOnly Property TT_CANCELPRICECHANGE As String
            Get
                Return Dataservice.TT_CANCELPRICECHANGE
            End Get
        End Property

        Public ReadOnly Property TT_CANCELRESERVATION As String
            Get
                Return Dataservice.TT_CANCELRESERVATION
            End Get
        End Property

        Public ReadOnly Property TT_CANCELSERVERTRANSFER As String
            Get
                Return Dataservice.TT_CANCELSERVERTRANSFER
            End Get
        End Property

        Public ReadOnly Property TT_CANCELTAB As String
            Get
                ' TT_CANCELTAB and TT_CLOSETAB further down are independent keys.
                Return Dataservice.TT_CANCELTAB
            End Get
        End Property

        Public ReadOnly Property TT_CANCELVOID As String
            Get
                Return Dataservice.TT_CANCELVOID
            End Get
        End Property

        Public ReadOnly Property TT_CANCELWEIGHTENTRY As String
            Get
                Return Dataservice.TT_CANCELWEIGHTENTRY
            End Get
        End Property

        Public ReadOnly Property TT_CAPTURE As String
            Get
                ' The caption is returned only, and no payment step is started by reading it.
                Return Dataservice.TT_CAPTURE
            End Get
        End Property

        Public ReadOnly Property TT_CARD As String
            Get
                Return Dataservice.TT_CARD
            End Get
        End Property

        Public ReadOnly Property TT_CARDDEACTIVATED As String
            Get
                ' Each card status message below is its own key. No card is inspected here, so the
                ' screen decides which message applies.
                Return Dataservice.TT_CARDDEACTIVATED
            End Get
        End Property

        Public ReadOnly Property TT_CARDEXPIRED As String
            Get
                Return Dataservice.TT_CARDEXPIRED
            End Get
        End Property

        Public ReadOnly Property TT_CARDHOLDER As String
            Get
                Return Dataservice.TT_CARDHOLDER
            End Get
        End Property

        Public ReadOnly Property TT_CARDID As String
            Get
                Return Dataservice.TT_CARDID
            End Get
        End Property

        Public ReadOnly Property TT_CARDISSUER As String
            Get
                Return Dataservice.TT_CARDISSUER
            End Get
        End Property

        Public ReadOnly Property TT_CARDNOTFOUND As String
            Get
                Return Dataservice.TT_CARDNOTFOUND
            End Get
        End Property

        Public ReadOnly Property TT_CARDOUTOFFUNDS As String
            Get
                Return Dataservice.TT_CARDOUTOFFUNDS
            End Get
        End Property

        Public ReadOnly Property TT_CARDSTATUS As String
            Get
                Return Dataservice.TT_CARDSTATUS
            End Get
        End Property

        Public ReadOnly Property TT_CARDSWIPE As String
            Get
                Return Dataservice.TT_CARDSWIPE
            End Get
        End Property

        Public ReadOnly Property TT_CARDTRACK As String
            Get
                Return Dataservice.TT_CARDTRACK
            End Get
        End Property

        Public ReadOnly Property TT_CARDTYPE As String
            Get
                ' TT_CARDTYPE, TT_CARDTRACK and TT_CARDSWIPE sort in reverse of their listing when
                ' read upward; S before T at the fifth letter, then R before Y.
                Return Dataservice.TT_CARDTYPE
            End Get
        End Property

        Public ReadOnly Property TT_CASH As String
            Get
                Return Dataservice.TT_CASH
            End Get
        End Property

        Public ReadOnly Property TT_CASHBACK As String
            Get
                ' TT_CASHBACK, TT_CASHBANK and TT_CASHDISCOUNT are separate members despite the
                ' shared CASH prefix.
                Return Dataservice.TT_CASHBACK
            End Get
        End Property

        Public ReadOnly Property TT_CASHBANK As String
            Get
                Return Dataservice.TT_CASHBANK
            End Get
        End Property

        Public ReadOnly Property TT_CASHDISCOUNT As String
            Get
                Return Dataservice.TT_CASHDISCOUNT
            End Get
        End Property

        Public ReadOnly Property TT_CASHDRAWER As String
            Get
                Return Dataservice.TT_CASHDRAWER
            End Get
        End Property

        Public ReadOnly Property TT_CASHDRAWERCOUNT As String
            Get
                ' TT_CASHDRAWERCOUNT and TT_COUNTDRAWER further down are separate members, so the
                ' same screen wording must be edited in both if both are bound.
                Return Dataservice.TT_CASHDRAWERCOUNT
            End Get
        End Property

        ''' <summary>
        ''' Mixed case, like TT_All; a binding must use this exact casing.
        ''' </summary>
        Public ReadOnly Property TT_CashDrawerId As String
            Get
                Return Dataservice.TT_CashDrawerId
            End Get
        End Property

        Public ReadOnly Property TT_CASHDRAWEROPEN As String
            Get
                ' Only the text is returned. The drawer's state is not queried by this getter.
                Return Dataservice.TT_CASHDRAWEROPEN
            End Get
        End Property

        Public ReadOnly Property TT_CASHDRAWERS As String
            Get
                ' TT_CASHDRAWERS is the plural key, separate from TT_CASHDRAWER, and this class
                ' holds no count to choose between them.
                Return Dataservice.TT_CASHDRAWERS
            End Get
        End Property

        Public ReadOnly Property TT_CASHDRAWERSETTINGS As String
            Get
                Return Dataservice.TT_CASHDRAWERSETTINGS
            End Get
        End Property

        Public ReadOnly Property TT_CASHDROPDELETECONFIRMATION As String
            Get
                ' The confirmation wording is stored whole. Nothing is deleted by reading this
                ' property.
                Return Dataservice.TT_CASHDROPDELETECONFIRMATION
            End Get
        End Property

        ''' <summary>
        ''' Mixed case, like TT_All; a binding must use this exact casing.
        ''' </summary>
        Public ReadOnly Property TT_CashDropId As String
            Get
                Return Dataservice.TT_CashDropId
            End Get
        End Property

        Public ReadOnly Property TT_CASHDROPS As String
            Get
                Return Dataservice.TT_CASHDROPS
            End Get
        End Property

        Public ReadOnly Property TT_CASHGRATUITIESDECLARATION As String
            Get
                ' The caption is served as it is. No declared amount passes through this class.
                Return Dataservice.TT_CASHGRATUITIESDECLARATION
            End Get
        End Property

        Public ReadOnly Property TT_CASHIER As String
            Get
                Return Dataservice.TT_CASHIER
            End Get
        End Property

        Public ReadOnly Property TT_CASHINDRAWER As String
            Get
                ' TT_CASHINDRAWER sorts after TT_CASHIER because E precedes N at the sixth letter.
                Return Dataservice.TT_CASHINDRAWER
            End Get
        End Property

        Public ReadOnly Property TT_CASHPAIDOUT As String
            Get
                Return Dataservice.TT_CASHPAIDOUT
            End Get
        End Property

        ''' <summary>
        ''' TT_CASHPAIDOUT and TT_CASHPAYOUT are distinct keys with distinct Dataservice members.
        ''' Renaming one to match the other would leave its bindings pointing at a name that no
        ''' longer exists.
        ''' </summary>
        Public ReadOnly Property TT_CASHPAYOUT As String
            Get
                Return Dataservice.TT_CASHPAYOUT
            End Get
        End Property

        Public ReadOnly Property TT_CHANGE As String
            Get
                ' TT_CHANGE prefixes both the CHANGEDUE keys and keys such as TT_CHANGETABLE.
                ' These are unrelated members, and none is derived from TT_CHANGE.
                Return Dataservice.TT_CHANGE
            End Get
        End Property

        Public ReadOnly Property TT_CHANGECUSTOMER As String
            Get
                ' TT_CHANGECUSTOMER, TT_CHANGENAME and TT_CHANGETHECUSTOMERNAME are three separate
                ' members, so edits to one leave the others as they were.
                Return Dataservice.TT_CHANGECUSTOMER
            End Get
        End Property

        Public ReadOnly Property TT_CHANGEDRIVER As String
            Get
                Return Dataservice.TT_CHANGEDRIVER
            End Get
        End Property

        Public ReadOnly Property TT_CHANGEDUE As String
            Get
                Return Dataservice.TT_CHANGEDUE
            End Get
        End Property

        ''' <summary>
        ''' This is the foreign-currency counterpart of TT_CHANGEDUE, read from its own member. A
        ''' screen that shows both amounts needs both keys.
        ''' </summary>
        Public ReadOnly Property TT_CHANGEDUEFOREIGN As String
            Get
                Return Dataservice.TT_CHANGEDUEFOREIGN
            End Get
        End Property

        Public ReadOnly Property TT_CHANGEDUEINCLUDES As String
            Get
                ' Nothing is appended to this text. Any amounts listed after it must be joined by
                ' the screen.
                Return Dataservice.TT_CHANGEDUEINCLUDES
            End Get
        End Property

        Public ReadOnly Property TT_CHANGEITEMNAME As String
            Get
                Return Dataservice.TT_CHANGEITEMNAME
            End Get
        End Property

        Public ReadOnly Property TT_CHANGELOYALTYCARD As String
            Get
                Return Dataservice.TT_CHANGELOYALTYCARD
            End Get
        End Property

        Public ReadOnly Property TT_CHANGENAME As String
            Get
                Return Dataservice.TT_CHANGENAME
            End Get
        End Property

        Public ReadOnly Property TT_CHANGEPAYMENTMETHOD As String
            Get
                Return Dataservice.TT_CHANGEPAYMENTMETHOD
            End Get
        End Property

        Public ReadOnly Property TT_CHANGEQUANTITYORGUEST As String
            Get
                ' The key is stored whole. The OR inside its name does not split it into two
                ' texts.
                Return Dataservice.TT_CHANGEQUANTITYORGUEST
            End Get
        End Property

        ''' <summary>
        ''' This is a separate key from TT_CHANGELOYALTYCARD. Each returns its own text, so a screen
        ''' bound to one does not follow wording changes made to the other.
        ''' </summary>
        Public ReadOnly Property TT_CHANGEREWARDSCARD As String
            Get
                Return Dataservice.TT_CHANGEREWARDSCARD
            End Get
        End Property

        Public ReadOnly Property TT_CHANGESTARTTIME As String
            Get
                Return Dataservice.TT_CHANGESTARTTIME
            End Get
        End Property

        Public ReadOnly Property TT_CHANGETABLE As String
            Get
                ' TT_CHANGETABLE reads its own member, and no table is read or changed by this
                ' getter.
                Return Dataservice.TT_CHANGETABLE
            End Get
        End Property

        Public ReadOnly Property TT_CHANGETHECUSTOMERNAME As String
            Get
                Return Dataservice.TT_CHANGETHECUSTOMERNAME
            End Get
        End Property

        Public ReadOnly Property TT_CHANGEWEIGHT As String
            Get
                Return Dataservice.TT_CHANGEWEIGHT
            End Get
        End Property

        Public ReadOnly Property TT_CHARGE As String
            Get
                ' TT_CHARGE and TT_CHARGEAMOUNT are separate keys.
                Return Dataservice.TT_CHARGE
            End Get
        End Property

        Public ReadOnly Property TT_CHARGEAMOUNT As String
            Get
                Return Dataservice.TT_CHARGEAMOUNT
            End Get
        End Property

        ''' <summary>
        ''' This is a different key from TT_CHECKIN further down. The names differ by more than
        ''' case, so both can exist here, and one must not be bound in place of the other.
        ''' </summary>
        Public ReadOnly Property TT_CheckedIn As String
            Get
                Return Dataservice.TT_CheckedIn
            End Get
        End Property

        Public ReadOnly Property TT_CHECKID As String
            Get
                ' The order ignores case, so TT_CheckedIn sorts before TT_CHECKID (E before I),
                ' and TT_CHECKID sorts before TT_CHECKIN (D before N).
                Return Dataservice.TT_CHECKID
            End Get
        End Property

        Public ReadOnly Property TT_CHECKIN As String
            Get
                Return Dataservice.TT_CHECKIN
            End Get
        End Property

        Public ReadOnly Property TT_CHECKINALL As String
            Get
                ' TT_CHECKINALL and TT_CHECKINDELIVERY read their own members and are not
                ' TT_CHECKIN with text appended.
                Return Dataservice.TT_CHECKINALL
            End Get
        End Property

        Public ReadOnly Property TT_CHECKINDELIVERY As String
            Get
                Return Dataservice.TT_CHECKINDELIVERY
            End Get
        End Property

        Public ReadOnly Property TT_CHECKS As String
            Get
                ' TT_CHECKS is independent of TT_CHECKID and the CHECKIN keys above it.
                Return Dataservice.TT_CHECKS
            End Get
        End Property

        Public ReadOnly Property TT_CHILD As String
            Get
                Return Dataservice.TT_CHILD
            End Get
        End Property

        ''' <summary>
        ''' Singular and plural are separate keys, as with TT_ADULT and TT_ADULTS. The screen
        ''' decides which of TT_CHILD and TT_CHILDREN to bind.
        ''' </summary>
        Public ReadOnly Property TT_CHILDREN As String
            Get
                Return Dataservice.TT_CHILDREN
            End Get
        End Property

        Public ReadOnly Property TT_CITY As String
            Get
                ' Only the caption is served, and no address value passes through this property.
                Return Dataservice.TT_CITY
            End Get
        End Property

        Public ReadOnly Property TT_CLEAR As String
            Get
                Return Dataservice.TT_CLEAR
            End Get
        End Property

        Public ReadOnly Property TT_CLEARALL As String
            Get
                ' TT_CLEAR, TT_CLEARALL and TT_CLEARALLMENUITEMCOUNTERS are three members.
                ' Clearing nothing happens on read; they are captions only.
                Return Dataservice.TT_CLEARALL
            End Get
        End Property

        Public ReadOnly Property TT_CLEARALLMENUITEMCOUNTERS As String
            Get
                Return Dataservice.TT_CLEARALLMENUITEMCOUNTERS
            End Get
        End Property

        Public ReadOnly Property TT_CLICKADDTOADDANEWADDRESS As String
            Get
                ' The key mentions Add, yet it reads its own member and is not built from TT_ADD.
                ' Changing the Add button's text leaves this instruction's wording as it was.
                Return Dataservice.TT_CLICKADDTOADDANEWADDRESS
            End Get
        End Property

        Public ReadOnly Property TT_CLICKDELETETODELETETHESELECTEDADDRESS As String
            Get
                ' Likewise, this instruction is independent of any caption for a delete button, so
                ' the two can drift apart unless both entries are edited together.
                Return Dataservice.TT_CLICKDELETETODELETETHESELECTEDADDRESS
            End Get
        End Property

        Public ReadOnly Property TT_CLICKSAVEIFTHISISANEWLOYALTYCARD As String
            Get
                Return Dataservice.TT_CLICKSAVEIFTHISISANEWLOYALTYCARD
            End Get
        End Property

        Public ReadOnly Property TT_CLICKSUBMITTOCONTINUEORCANCELTORETURN As String
            Get
                ' The instruction names two actions in one stored text, not TT_CONTINUE or
                ' TT_CANCEL joined together.
                Return Dataservice.TT_CLICKSUBMITTOCONTINUEORCANCELTORETURN
            End Get
        End Property

        Public ReadOnly Property TT_CLICKTOSAVE As String
            Get
                Return Dataservice.TT_CLICKTOSAVE
            End Get
        End Property

        Public ReadOnly Property TT_CLOCKEDINAT As String
            Get
                ' The AT endings on TT_CLOCKEDINAT and TT_CLOCKEDOUTAT leave the text open. The
                ' time shown after each must be joined by the screen.
                Return Dataservice.TT_CLOCKEDINAT
            End Get
        End Property

        Public ReadOnly Property TT_CLOCKEDINSINCE As String
            Get
                Return Dataservice.TT_CLOCKEDINSINCE
            End Get
        End Property

        Public ReadOnly Property TT_CLOCKEDOUTAT As String
            Get
                Return Dataservice.TT_CLOCKEDOUTAT
            End Get
        End Property

        Public ReadOnly Property TT_CLOCKIN As String
            Get
                ' TT_CLOCKIN and TT_CLOCKOUT are separate keys. No clock state is read here, so
                ' the screen chooses which to show.
                Return Dataservice.TT_CLOCKIN
            End Get
        End Property

        Public ReadOnly Property TT_CLOCKOUT As String
            Get
                Return Dataservice.TT_CLOCKOUT
            End Get
        End Property

        Public ReadOnly Property TT_CLOCKOUTATENDOFSHIFT As String
            Get
                Return Dataservice.TT_CLOCKOUTATENDOFSHIFT
            End Get
        End Property

        Public ReadOnly Property TT_CLOSE As String
            Get
                ' TT_CLOSE is independent of TT_CLOSETAB and TT_CLOSEZENRAREX, which follow it.
                Return Dataservice.TT_CLOSE
            End Get
        End Property

        Public ReadOnly Property TT_CLOSEZENRAREX As String
            Get
                ' The name is used exactly as spelled, and a binding path must repeat it letter
                ' for letter in this casing.
                Return Dataservice.TT_CLOSEZENRAREX
            End Get
        End Property

        Public ReadOnly Property TT_CLOSETAB As String
            Get
                ' Declaration order has no effect at run time. A binding finds a property by name
                ' wherever it sits in the region.
                Return Dataservice.TT_CLOSETAB
            End Get
        End Property

        Public ReadOnly Property TT_CLOUDSERVICECONNECTIONERROR As String
            Get
                ' The message text is fixed per language. It is returned whether or not any
                ' connection has failed.
                Return Dataservice.TT_CLOUDSERVICECONNECTIONERROR
            End Get
        End Property

        Public ReadOnly Property TT_COIN As String
            Get
                Return Dataservice.TT_COIN
            End Get
        End Property

        Public ReadOnly Property TT_COLD As String
            Get
                Return Dataservice.TT_COLD
            End Get
        End Property

        Public ReadOnly Property TT_COMBINE As String
            Get
                ' TT_COMBINE sorts after TT_COLD because M follows L at the third letter.
                Return Dataservice.TT_COMBINE
            End Get
        End Property

        Public ReadOnly Property TT_COMP As String
            Get
                ' TT_COMP, TT_COMPITEM and TT_COMPORDER read separate members, and none is derived
                ' from TT_COMP.
                Return Dataservice.TT_COMP
            End Get
        End Property

        Public ReadOnly Property TT_COMPITEM As String
            Get
                Return Dataservice.TT_COMPITEM
            End Get
        End Property

        Public ReadOnly Property TT_COMPORDER As String
            Get
                Return Dataservice.TT_COMPORDER
            End Get
        End Property

        Public ReadOnly Property TT_COMPORDERCONFIRMATIONMESSAGE As String
            Get
                Return Dataservice.TT_COMPORDERCONFIRMATIONMESSAGE
            End Get
        End Property

        Public ReadOnly Property TT_COMPOSE As String
            Get
                ' TT_COMPOSE shares its first letters with TT_COMP but is an unrelated member. It
                ' sorts after TT_COMPORDERCONFIRMATIONMESSAGE because S follows R, and before
                ' TT_COMPSBYITEMTYPE because O precedes S.
                Return Dataservice.TT_COMPOSE
            End Get
        End Property

        Public ReadOnly Property TT_COMPSBYITEMTYPE As String
            Get
                Return Dataservice.TT_COMPSBYITEMTYPE
            End Get
        End Property

        Public ReadOnly Property TT_CONFIRM As String
            Get
                ' TT_CONFIRM, TT_CONFIRMATION and TT_CONFIRMED are three members, so a dialog
                ' title and its button can carry different wording.
                Return Dataservice.TT_CONFIRM
            End Get
        End Property

        Public ReadOnly Property TT_CONFIRMATION As String
            Get
                Return Dataservice.TT_CONFIRMATION
            End Get
        End Property

        Public ReadOnly Property TT_CONFIRMED As String
            Get
                Return Dataservice.TT_CONFIRMED
            End Get
        End Property

        Public ReadOnly Property TT_CONFIRMMESSAGEDELETE As String
            Get
                ' The message is returned whole. No delete is carried out by reading this
                ' property.
                Return Dataservice.TT_CONFIRMMESSAGEDELETE
            End Get
        End Property

        Public ReadOnly Property TT_CONFIRMTRANSACTIONDETAILSTOPROCEED As String
            Get
                ' The sentence is one stored text and is not assembled from TT_CONFIRM or other
                ' keys.
                Return Dataservice.TT_CONFIRMTRANSACTIONDETAILSTOPROCEED
            End Get
        End Property

        Public ReadOnly Property TT_CONTINUE As String
            Get
                Return Dataservice.TT_CONTINUE
            End Get
        End Property

        ''' <summary>
        ''' This is a separate key from TT_CONTINUE, and the two can hold different wording. Keep
        ''' both while anything binds either.
        ''' </summary>
        Public ReadOnly Property TT_CONTINUEBUTTON As String
            Get
                Return Dataservice.TT_CONTINUEBUTTON
            End Get
        End Property

        ''' <summary>
        ''' Mixed case, like TT_All; a binding must use this exact casing.
        ''' </summary>
        Public ReadOnly Property TT_ConvertedToRegularOrder As String
            Get
                Return Dataservice.TT_ConvertedToRegularOrder
            End Get
        End Property

        Public ReadOnly Property TT_COUNT As String
            Get
                ' TT_COUNT and TT_COUNTDRAWER are separate keys, and neither counts anything; both
                ' are captions.
                Return Dataservice.TT_COUNT
            End Get
        End Property

        Public ReadOnly Property TT_COUNTDRAWER As String
            Get
                Return Dataservice.TT_COUNTDRAWER
            End Get
        End Property

        Public ReadOnly Property TT_CREDIT As String
            Get
                ' TT_CREDIT reads its own member. None of the CREDITCARD keys below is built from
                ' it.
                Return Dataservice.TT_CREDIT
            End Get
        End Property

        Public ReadOnly Property TT_CREDITCARDFEES As String
            Get
                Return Dataservice.TT_CREDITCARDFEES
            End Get
        End Property

        Public ReadOnly Property TT_CREDITCARDS As String
            Get
                ' TT_CREDITCARDS, TT_CREDITCARDTIPSREPORT, TT_CREDITCARDTOTALS and
                ' TT_CREDITCARDTRANSACTIONS are four separate members. Each report or list title
                ' must be edited on its own.
                Return Dataservice.TT_CREDITCARDS
            End Get
        End Property

        Public ReadOnly Property TT_CREDITCARDTIPSREPORT As String
            Get
                Return Dataservice.TT_CREDITCARDTIPSREPORT
            End Get
        End Property

        Public ReadOnly Property TT_CREDITCARDTOTALS As String
            Get
                Return Dataservice.TT_CREDITCARDTOTALS
            End Get
        End Property

        Public ReadOnly Property TT_CREDITCARDTRANSACTIONS As String
            Get
                Return Dataservice.TT_CREDITCARDTRANSACTIONS
            End Get
        End Property

        Public ReadOnly Property TT_CURRENCY As String
            Get
                ' Only the caption is returned, and no currency value or symbol passes through
                ' this property.
                Return Dataservice.TT_CURRENCY
            End Get
        End Property

        Public ReadOnly Property TT_CURRENTBUSINESSDAYTRANSACTIONS As String
            Get
                ' A new key that sorts after this one still goes before End Region. Region markers
                ' only fold the editor view and have no effect on bindings at run time.
                Return Dataservice.TT_CURRENTBUSINESSDAYTRANSACTIONS
            End Get
        End Property
#End Region

    End Class
End Namespace
