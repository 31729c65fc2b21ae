' Exposes UI caption strings on the shared base view model, running alphabetically from
' TT_CURRENTDAYALLPOSSTATIONS to TT_INSUFFICIENTQUANTITY, so a view bound to any derived view
' model can reach them by name. Each property is a read-only getter that returns the Dataservice
' member spelled the same way. Control goes from whoever reads the property into the getter and
' straight to Dataservice, with no logic in between, and Dataservice is the one piece of state
' they all share. Because the class is MustInherit, the object whose captions are read must be an
' instance of a derived view model.
Imports LormeTia

Namespace ViewModels.Base
Partial Public MustInherit Class BaseViewModel
    Inherits CommunityToolkit.Mvvm.ComponentModel.ObservableObject


#Region "PROPERTIES"

    ''' <summary>
    ''' Each caption is read from Dataservice on every get, so nothing is cached here and the text
    ''' is whatever Dataservice holds at that moment. These getters never raise PropertyChanged
    ''' themselves. A bound label keeps its old text until something raises PropertyChanged for that
    ''' property name. Renaming a property here breaks any XAML binding to it without a compile
    ''' error, because binding paths are strings resolved at runtime. Only the Dataservice member on
    ''' the right-hand side is checked by the compiler.
    ''' </summary>
    Public ReadOnly Property TT_CURRENTDAYALLPOSSTATIONS As String
        Get
            ' The value is handed back untouched. No trimming, formatting, fallback or default
            ' text is applied, so if Dataservice yields Nothing or an empty caption, the reader
            ' receives exactly that.
            Return Dataservice.TT_CURRENTDAYALLPOSSTATIONS
        End Get
    End Property
    ''' <summary>
    ''' Each property without a doc comment has this same shape. To add a caption, add the
    ''' Dataservice member first, because a getter naming a member Dataservice lacks will not
    ''' compile. Then place the property in the case-insensitive alphabetical order this region
    ''' keeps: TT_CURRENTDEPOSITS follows TT_CURRENTDAYALLPOSSTATIONS because DE sorts after DA.
    ''' </summary>
    Public ReadOnly Property TT_CURRENTDEPOSITS As String
        Get
            ' No getter in this region has a Try block. An exception raised while Dataservice
            ' produces the string therefore propagates out of the property to whatever read it.
            Return Dataservice.TT_CURRENTDEPOSITS
        End Get
    End Property
    Public ReadOnly Property TT_CURRENTDISCOUNT As String
        Get
            ' If Dataservice is a reference that is Nothing when a caption is first read, this
            ' member access throws a NullReferenceException rather than returning an empty
            ' caption. None of these getters guard against that case.
            Return Dataservice.TT_CURRENTDISCOUNT
        End Get
    End Property
    Public ReadOnly Property TT_CURRENTLIABILTIES As String
        Get
            Return Dataservice.TT_CURRENTLIABILTIES
        End Get
    End Property
    ''' <summary>
    ''' Names ending in FOR, like this one, come back as the bare caption. Nothing here appends an
    ''' item name or amount, so any text that completes the phrase must be joined by the caller or
    ''' by a value converter in the view.
    ''' </summary>
    Public ReadOnly Property TT_CURRENTLINEITEMDISCOUNTFOR As String
        Get
            Return Dataservice.TT_CURRENTLINEITEMDISCOUNTFOR
        End Get
    End Property
    Public ReadOnly Property TT_CURRENTLOCATION As String
        Get
            Return Dataservice.TT_CURRENTLOCATION
        End Get
    End Property
    Public ReadOnly Property TT_CURRENTORDERDISCOUNTS As String
        Get
            Return Dataservice.TT_CURRENTORDERDISCOUNTS
        End Get
    End Property
    Public ReadOnly Property TT_CURRENTPRICE As String
        Get
            Return Dataservice.TT_CURRENTPRICE
        End Get
    End Property
    ''' <summary>
    ''' Like the other getters here, this one takes no arguments and has no setter, so a TwoWay
    ''' binding cannot write a value back. The only way to alter the text this returns is to alter
    ''' what the matching Dataservice member returns.
    ''' </summary>
    Public ReadOnly Property TT_CURRENTQUANTITY As String
        Get
            Return Dataservice.TT_CURRENTQUANTITY
        End Get
    End Property
    Public ReadOnly Property TT_CURRENTSELECTION As String
        Get
            Return Dataservice.TT_CURRENTSELECTION
        End Get
    End Property
    Public ReadOnly Property TT_CURRENTSTATUS As String
        Get
            Return Dataservice.TT_CURRENTSTATUS
        End Get
    End Property
    ''' <summary>
    ''' Binding paths match whole property names, so TT_CUSTOMER resolves only to this member and
    ''' never to the longer TT_CUSTOMER... names below. Each of those is a separate read from its
    ''' own Dataservice member.
    ''' </summary>
    Public ReadOnly Property TT_CUSTOMER As String
        Get
            Return Dataservice.TT_CUSTOMER
        End Get
    End Property
    Public ReadOnly Property TT_CUSTOMERACCOUNT As String
        Get
            Return Dataservice.TT_CUSTOMERACCOUNT
        End Get
    End Property
    Public ReadOnly Property TT_CUSTOMERACCOUNTBARCODE As String
        Get
            Return Dataservice.TT_CUSTOMERACCOUNTBARCODE
        End Get
    End Property
    Public ReadOnly Property TT_CUSTOMERACCOUNTBARCODEDESCRIPTION As String
        Get
            Return Dataservice.TT_CUSTOMERACCOUNTBARCODEDESCRIPTION
        End Get
    End Property
    Public ReadOnly Property TT_CUSTOMERACCOUNTPAYMENT As String
        Get
            Return Dataservice.TT_CUSTOMERACCOUNTPAYMENT
        End Get
    End Property
    Public ReadOnly Property TT_CUSTOMERACCOUNTSTATUS As String
        Get
            Return Dataservice.TT_CUSTOMERACCOUNTSTATUS
        End Get
    End Property
    Public ReadOnly Property TT_CUSTOMERACCOUNTSUMMARY As String
        Get
            Return Dataservice.TT_CUSTOMERACCOUNTSUMMARY
        End Get
    End Property
    Public ReadOnly Property TT_CUSTOMERACCOUNTTRANSACTION As String
        Get
            Return Dataservice.TT_CUSTOMERACCOUNTTRANSACTION
        End Get
    End Property
    ''' <summary>
    ''' This returns a plain caption and reads no customer data. Deciding whether and when the
    ''' blocked caption appears rests entirely with the view or the derived view model.
    ''' </summary>
    Public ReadOnly Property TT_CUSTOMERBLOCKED As String
        Get
            Return Dataservice.TT_CUSTOMERBLOCKED
        End Get
    End Property
    Public ReadOnly Property TT_CUSTOMERIMAGE As String
        Get
            Return Dataservice.TT_CUSTOMERIMAGE
        End Get
    End Property
    Public ReadOnly Property TT_CUSTOMERINFORMATION As String
        Get
            Return Dataservice.TT_CUSTOMERINFORMATION
        End Get
    End Property
    Public ReadOnly Property TT_CUSTOMERLOOKUP As String
        Get
            Return Dataservice.TT_CUSTOMERLOOKUP
        End Get
    End Property
    ''' <summary>
    ''' This is the label text for a name field, not a customer's name. The getter holds no customer
    ''' and returns the same Dataservice member whichever customer is on screen.
    ''' </summary>
    Public ReadOnly Property TT_CUSTOMERNAME As String
        Get
            Return Dataservice.TT_CUSTOMERNAME
        End Get
    End Property
    Public ReadOnly Property TT_CUSTOMERNOTES As String
        Get
            Return Dataservice.TT_CUSTOMERNOTES
        End Get
    End Property
    Public ReadOnly Property TT_CUSTOMERRECEIPT As String
        Get
            Return Dataservice.TT_CUSTOMERRECEIPT
        End Get
    End Property
    Public ReadOnly Property TT_CUSTOMERSINCE As String
        Get
            Return Dataservice.TT_CUSTOMERSINCE
        End Get
    End Property
    Public ReadOnly Property TT_CUSTOMERTYPE As String
        Get
            Return Dataservice.TT_CUSTOMERTYPE
        End Get
    End Property
    ''' <summary>
    ''' TT_CUSTOMPAYMENT sorts after TT_CUSTOMERTYPE because the E in CUSTOMER comes before P.
    ''' Keeping this order makes it quick to see whether a caption already exists before adding
    ''' another. VB would reject a second declaration whose name matched an existing one in any
    ''' casing.
    ''' </summary>
    Public ReadOnly Property TT_CUSTOMPAYMENT As String
        Get
            Return Dataservice.TT_CUSTOMPAYMENT
        End Get
    End Property
    Public ReadOnly Property TT_DARKBACKGROUND As String
        Get
            Return Dataservice.TT_DARKBACKGROUND
        End Get
    End Property
    Public ReadOnly Property TT_DATABASE As String
        Get
            Return Dataservice.TT_DATABASE
        End Get
    End Property
    Public ReadOnly Property TT_DATABASEUPDATEINPROGRESS As String
        Get
            Return Dataservice.TT_DATABASEUPDATEINPROGRESS
        End Get
    End Property
    ''' <summary>
    ''' Despite the name, this returns a caption String, not a Date. It neither reads the clock nor
    ''' formats anything, so a displayed date must come from some other property.
    ''' </summary>
    Public ReadOnly Property TT_DATE As String
        Get
            Return Dataservice.TT_DATE
        End Get
    End Property
    Public ReadOnly Property TT_DATEBLOCKED As String
        Get
            Return Dataservice.TT_DATEBLOCKED
        End Get
    End Property
    Public ReadOnly Property TT_DATEISSUED As String
        Get
            Return Dataservice.TT_DATEISSUED
        End Get
    End Property
    Public ReadOnly Property TT_DATESOLD As String
        Get
            Return Dataservice.TT_DATESOLD
        End Get
    End Property
    Public ReadOnly Property TT_DAYS As String
        Get
            Return Dataservice.TT_DAYS
        End Get
    End Property
    Public ReadOnly Property TT_DEACTIVATE As String
        Get
            Return Dataservice.TT_DEACTIVATE
        End Get
    End Property
    Public ReadOnly Property TT_DEBITSALE As String
        Get
            Return Dataservice.TT_DEBITSALE
        End Get
    End Property
    Public ReadOnly Property TT_DEDUCT As String
        Get
            Return Dataservice.TT_DEDUCT
        End Get
    End Property
    ''' <summary>
    ''' Verb forms are separate members. TT_DEDUCT and TT_DEDUCTED are two independent reads from
    ''' Dataservice, and neither is built from the other by adding a suffix.
    ''' </summary>
    Public ReadOnly Property TT_DEDUCTED As String
        Get
            Return Dataservice.TT_DEDUCTED
        End Get
    End Property
    Public ReadOnly Property TT_DEFAULTATTHISSTATION As String
        Get
            Return Dataservice.TT_DEFAULTATTHISSTATION
        End Get
    End Property
    Public ReadOnly Property TT_DEFAULTNUMBEROFGUESTS As String
        Get
            Return Dataservice.TT_DEFAULTNUMBEROFGUESTS
        End Get
    End Property
    Public ReadOnly Property TT_DELAY As String
        Get
            Return Dataservice.TT_DELAY
        End Get
    End Property
    Public ReadOnly Property TT_DELAYORDER As String
        Get
            Return Dataservice.TT_DELAYORDER
        End Get
    End Property
    ''' <summary>
    ''' A caption named after an action carries no behavior. Reading TT_DELETE returns text and
    ''' deletes nothing, so the command a delete button runs has to be bound on its own.
    ''' </summary>
    Public ReadOnly Property TT_DELETE As String
        Get
            Return Dataservice.TT_DELETE
        End Get
    End Property
    Public ReadOnly Property TT_DELETECURRENTASSIGNMENT As String
        Get
            Return Dataservice.TT_DELETECURRENTASSIGNMENT
        End Get
    End Property
    ''' <summary>
    ''' Long sentence-style captions are returned in one piece. The getter does not wrap or truncate
    ''' them, so fitting them on screen is left to the view's layout.
    ''' </summary>
    Public ReadOnly Property TT_DELETEWHENENDOFDAYISRUN As String
        Get
            Return Dataservice.TT_DELETEWHENENDOFDAYISRUN
        End Get
    End Property
    Public ReadOnly Property TT_DELIVERIES As String
        Get
            Return Dataservice.TT_DELIVERIES
        End Get
    End Property
    ''' <summary>
    ''' TT_DELIVERIES, TT_DELIVERIESOUT, TT_DELIVERY and the TT_DELIVERY... captions below are each
    ''' read through their own Dataservice member. No caption in this region is derived from
    ''' another.
    ''' </summary>
    Public ReadOnly Property TT_DELIVERIESOUT As String
        Get
            Return Dataservice.TT_DELIVERIESOUT
        End Get
    End Property
    Public ReadOnly Property TT_DELIVERY As String
        Get
            Return Dataservice.TT_DELIVERY
        End Get
    End Property
    Public ReadOnly Property TT_DELIVERYCHARGE As String
        Get
            Return Dataservice.TT_DELIVERYCHARGE
        End Get
    End Property
    Public ReadOnly Property TT_DELIVERYCHARGEDETAILS As String
        Get
            Return Dataservice.TT_DELIVERYCHARGEDETAILS
        End Get
    End Property
    Public ReadOnly Property TT_DELIVERYCHARGES As String
        Get
            Return Dataservice.TT_DELIVERYCHARGES
        End Get
    End Property
    Public ReadOnly Property TT_DELIVERYCOMPLETE As String
        Get
            Return Dataservice.TT_DELIVERYCOMPLETE
        End Get
    End Property
    Public ReadOnly Property TT_DELIVERYOUT As String
        Get
            Return Dataservice.TT_DELIVERYOUT
        End Get
    End Property
    Public ReadOnly Property TT_DELIVERYSENTOUT As String
        Get
            Return Dataservice.TT_DELIVERYSENTOUT
        End Get
    End Property
    Public ReadOnly Property TT_DELIVERYTRANSFERRED As String
        Get
            Return Dataservice.TT_DELIVERYTRANSFERRED
        End Get
    End Property
    Public ReadOnly Property TT_DEPOSIT As String
        Get
            Return Dataservice.TT_DEPOSIT
        End Get
    End Property
    Public ReadOnly Property TT_DEPOSITTYPE As String
        Get
            Return Dataservice.TT_DEPOSITTYPE
        End Get
    End Property
    Public ReadOnly Property TT_DESIGNER As String
        Get
            Return Dataservice.TT_DESIGNER
        End Get
    End Property
    Public ReadOnly Property TT_DETAILS As String
        Get
            Return Dataservice.TT_DETAILS
        End Get
    End Property
    Public ReadOnly Property TT_DEVICE As String
        Get
            Return Dataservice.TT_DEVICE
        End Get
    End Property
    Public ReadOnly Property TT_DEVICEHISTORY As String
        Get
            Return Dataservice.TT_DEVICEHISTORY
        End Get
    End Property
    Public ReadOnly Property TT_DISABLECARD As String
        Get
            Return Dataservice.TT_DISABLECARD
        End Get
    End Property
    ''' <summary>
    ''' TT_DISABLED, and TT_ENABLED further down, return String, not Boolean. They say nothing on
    ''' their own about whether a control is enabled, and binding one to an enabled-state property
    ''' would need a converter.
    ''' </summary>
    Public ReadOnly Property TT_DISABLED As String
        Get
            Return Dataservice.TT_DISABLED
        End Get
    End Property
    Public ReadOnly Property TT_DISCARDCHANGESANDEXIT As String
        Get
            Return Dataservice.TT_DISCARDCHANGESANDEXIT
        End Get
    End Property
    ''' <summary>
    ''' The four TT_DISCARDCHANGESAND... prompts read four separate members. Nothing here selects
    ''' among them, so the view must name the one it needs in its binding path.
    ''' </summary>
    Public ReadOnly Property TT_DISCARDCHANGESANDRELOADORDER As String
        Get
            Return Dataservice.TT_DISCARDCHANGESANDRELOADORDER
        End Get
    End Property
    Public ReadOnly Property TT_DISCARDCHANGESANDRETURNTOMAINSCREEN As String
        Get
            Return Dataservice.TT_DISCARDCHANGESANDRETURNTOMAINSCREEN
        End Get
    End Property
    Public ReadOnly Property TT_DISCARDCHANGESANDSTARTNEWORDER As String
        Get
            Return Dataservice.TT_DISCARDCHANGESANDSTARTNEWORDER
        End Get
    End Property
    ''' <summary>
    ''' TT_DISCOUNT and TT_DISCOUNTS are distinct members, as are TT_CURRENTDISCOUNT and
    ''' TT_FIXEDDISCOUNT elsewhere in the region. None of these getters computes or applies any
    ''' discount.
    ''' </summary>
    Public ReadOnly Property TT_DISCOUNT As String
        Get
            Return Dataservice.TT_DISCOUNT
        End Get
    End Property
    Public ReadOnly Property TT_DISCOUNTS As String
        Get
            Return Dataservice.TT_DISCOUNTS
        End Get
    End Property
    Public ReadOnly Property TT_DISCOUNTSARERECALCULATEDFOREACHCUSTOMER As String
        Get
            Return Dataservice.TT_DISCOUNTSARERECALCULATEDFOREACHCUSTOMER
        End Get
    End Property
    Public ReadOnly Property TT_DISTANCE As String
        Get
            Return Dataservice.TT_DISTANCE
        End Get
    End Property
    Public ReadOnly Property TT_DONOTPRINT As String
        Get
            Return Dataservice.TT_DONOTPRINT
        End Get
    End Property
    ''' <summary>
    ''' Reading this caption changes no stock. The getter returns text only, so acting on the option
    ''' it labels is up to the code that handles that choice, and the same holds for TT_DONOTPRINT
    ''' just above.
    ''' </summary>
    Public ReadOnly Property TT_DONOTRETURNTOINVENTORY As String
        Get
            Return Dataservice.TT_DONOTRETURNTOINVENTORY
        End Get
    End Property
    Public ReadOnly Property TT_DOWNLOADINGACTIVEDEVICEINFORMATION As String
        Get
            Return Dataservice.TT_DOWNLOADINGACTIVEDEVICEINFORMATION
        End Get
    End Property
    ''' <summary>
    ''' Reading this prompt shows no dialog and starts no shutdown. Asking the question and acting
    ''' on the answer belong to whatever code displays the text.
    ''' </summary>
    Public ReadOnly Property TT_DOYOUWANTTOSHUTDOWNTHEAPP As String
        Get
            Return Dataservice.TT_DOYOUWANTTOSHUTDOWNTHEAPP
        End Get
    End Property
    Public ReadOnly Property TT_DRAWER As String
        Get
            Return Dataservice.TT_DRAWER
        End Get
    End Property
    ''' <summary>
    ''' TT_DRAWERCOUNTBALANCED, CORRECT, OVER and SHORT are four independent outcome captions.
    ''' Nothing here compares counted and expected totals. For example, a count of 95.00 against an
    ''' expected 100.00 must be mapped to TT_DRAWERCOUNTSHORT by the code that made the comparison.
    ''' </summary>
    Public ReadOnly Property TT_DRAWERCOUNTBALANCED As String
        Get
            Return Dataservice.TT_DRAWERCOUNTBALANCED
        End Get
    End Property
    Public ReadOnly Property TT_DRAWERCOUNTCORRECT As String
        Get
            Return Dataservice.TT_DRAWERCOUNTCORRECT
        End Get
    End Property
    Public ReadOnly Property TT_DRAWERCOUNTOVER As String
        Get
            Return Dataservice.TT_DRAWERCOUNTOVER
        End Get
    End Property
    Public ReadOnly Property TT_DRAWERCOUNTSHORT As String
        Get
            Return Dataservice.TT_DRAWERCOUNTSHORT
        End Get
    End Property
    ''' <summary>
    ''' Reading TT_DRAWEROPEN touches no hardware and opens no drawer. It is a caption returned from
    ''' Dataservice like the rest.
    ''' </summary>
    Public ReadOnly Property TT_DRAWEROPEN As String
        Get
            Return Dataservice.TT_DRAWEROPEN
        End Get
    End Property
    Public ReadOnly Property TT_DRAWERREPORT As String
        Get
            Return Dataservice.TT_DRAWERREPORT
        End Get
    End Property
    Public ReadOnly Property TT_DRAWERRESET As String
        Get
            ' TT_DRAWERRESET and TT_DrawerResetId below differ in more than case, so they are two
            ' separate members. A new name that differed from an existing one only in case would
            ' collide with it instead.
            Return Dataservice.TT_DRAWERRESET
        End Get
    End Property
    ''' <summary>
    ''' VB ignores case, but Xamarin.Forms binding paths do not. A binding must spell this as
    ''' TT_DrawerResetId, and a path written as TT_DRAWERRESETID finds no property and leaves the
    ''' caption blank without throwing. The same rule holds for every mixed-case name in this
    ''' region.
    ''' </summary>
    Public ReadOnly Property TT_DrawerResetId As String
        Get
            ' The Dataservice member is written here with the same mixed casing. VB would accept
            ' any casing on this side, but matching it keeps a text search for the exact name
            ' finding both the property and its source.
            Return Dataservice.TT_DrawerResetId
        End Get
    End Property
    Public ReadOnly Property TT_DRAWERSTART As String
        Get
            Return Dataservice.TT_DRAWERSTART
        End Get
    End Property
    Public ReadOnly Property TT_DRAWERSTARTAMOUNT As String
        Get
            Return Dataservice.TT_DRAWERSTARTAMOUNT
        End Get
    End Property
    Public ReadOnly Property TT_DRAWERSTARTAMOUNTDESCRIPTION As String
        Get
            Return Dataservice.TT_DRAWERSTARTAMOUNTDESCRIPTION
        End Get
    End Property
    Public ReadOnly Property TT_DRINKRECIPIES As String
        Get
            Return Dataservice.TT_DRINKRECIPIES
        End Get
    End Property
    ''' <summary>
    ''' Binding paths must use TT_Driver in exactly this casing. VB call sites compile with any
    ''' casing, so a mismatch shows up only as an empty caption at runtime.
    ''' </summary>
    Public ReadOnly Property TT_Driver As String
        Get
            ' TT_Driver sits after TT_DRINKRECIPIES and before TT_DRIVERLIABILITIES. Mixed-case
            ' names are filed in this region as if they were upper-cased.
            Return Dataservice.TT_Driver
        End Get
    End Property
    Public ReadOnly Property TT_DRIVERLIABILITIES As String
        Get
            Return Dataservice.TT_DRIVERLIABILITIES
        End Get
    End Property
    Public ReadOnly Property TT_DRIVERLIABILITYREPORT As String
        Get
            Return Dataservice.TT_DRIVERLIABILITYREPORT
        End Get
    End Property
    Public ReadOnly Property TT_DRIVERREPORT As String
        Get
            Return Dataservice.TT_DRIVERREPORT
        End Get
    End Property
    Public ReadOnly Property TT_DRW As String
        Get
            Return Dataservice.TT_DRW
        End Get
    End Property
    Public ReadOnly Property TT_DUE As String
        Get
            Return Dataservice.TT_DUE
        End Get
    End Property
    Public ReadOnly Property TT_DURATION As String
        Get
            Return Dataservice.TT_DURATION
        End Get
    End Property
    Public ReadOnly Property TT_EDIT As String
        Get
            Return Dataservice.TT_EDIT
        End Get
    End Property
    Public ReadOnly Property TT_EDITCUSTOMER As String
        Get
            Return Dataservice.TT_EDITCUSTOMER
        End Get
    End Property
    Public ReadOnly Property TT_EDITLIMIT As String
        Get
            Return Dataservice.TT_EDITLIMIT
        End Get
    End Property
    Public ReadOnly Property TT_EDITNAME As String
        Get
            Return Dataservice.TT_EDITNAME
        End Get
    End Property
    Public ReadOnly Property TT_EDITRESERVATION As String
        Get
            Return Dataservice.TT_EDITRESERVATION
        End Get
    End Property
    Public ReadOnly Property TT_EDITWAITINGLISTENTRY As String
        Get
            Return Dataservice.TT_EDITWAITINGLISTENTRY
        End Get
    End Property
    Public ReadOnly Property TT_ELAPSEDTIME As String
        Get
            Return Dataservice.TT_ELAPSEDTIME
        End Get
    End Property
    Public ReadOnly Property TT_EMAIL As String
        Get
            Return Dataservice.TT_EMAIL
        End Get
    End Property
    ''' <summary>
    ''' The message body and subject captions are returned exactly as Dataservice holds them. If
    ''' that text contains placeholders, nothing here fills them in, so any order number or amount a
    ''' message needs must be substituted by the code composing it.
    ''' </summary>
    Public ReadOnly Property TT_EMAILMESSAGEBODY As String
        Get
            Return Dataservice.TT_EMAILMESSAGEBODY
        End Get
    End Property
    Public ReadOnly Property TT_EMAILMESSAGESUBJECT As String
        Get
            Return Dataservice.TT_EMAILMESSAGESUBJECT
        End Get
    End Property
    Public ReadOnly Property TT_EMPLOYEE As String
        Get
            Return Dataservice.TT_EMPLOYEE
        End Get
    End Property
    Public ReadOnly Property TT_EMPLOYEEBANKING As String
        Get
            Return Dataservice.TT_EMPLOYEEBANKING
        End Get
    End Property
    Public ReadOnly Property TT_EMPLOYEECLOCKIN As String
        Get
            Return Dataservice.TT_EMPLOYEECLOCKIN
        End Get
    End Property
    Public ReadOnly Property TT_EMPLOYEESTATUS As String
        Get
            Return Dataservice.TT_EMPLOYEESTATUS
        End Get
    End Property
    Public ReadOnly Property TT_ENABLED As String
        Get
            Return Dataservice.TT_ENABLED
        End Get
    End Property
    Public ReadOnly Property TT_ENDDATE As String
        Get
            Return Dataservice.TT_ENDDATE
        End Get
    End Property
    Public ReadOnly Property TT_ENDOFDAY As String
        Get
            Return Dataservice.TT_ENDOFDAY
        End Get
    End Property
    Public ReadOnly Property TT_ENDOFDAYCONFIRMATION As String
        Get
            Return Dataservice.TT_ENDOFDAYCONFIRMATION
        End Get
    End Property
    Public ReadOnly Property TT_ENDOFDAYDISABLED As String
        Get
            Return Dataservice.TT_ENDOFDAYDISABLED
        End Get
    End Property
    Public ReadOnly Property TT_ENDOFDAYNOTE As String
        Get
            Return Dataservice.TT_ENDOFDAYNOTE
        End Get
    End Property
    Public ReadOnly Property TT_ENDSHIFT As String
        Get
            Return Dataservice.TT_ENDSHIFT
        End Get
    End Property
    Public ReadOnly Property TT_ENDSHIFTDRIVERMESSAGE As String
        Get
            Return Dataservice.TT_ENDSHIFTDRIVERMESSAGE
        End Get
    End Property
    Public ReadOnly Property TT_ENDSHIFTLOG As String
        Get
            Return Dataservice.TT_ENDSHIFTLOG
        End Get
    End Property
    Public ReadOnly Property TT_ENDSHIFTSERVERMESSAGE As String
        Get
            Return Dataservice.TT_ENDSHIFTSERVERMESSAGE
        End Get
    End Property
    Public ReadOnly Property TT_ENTERAMOUNTREMOVEDFROMCASHDRAWER As String
        Get
            Return Dataservice.TT_ENTERAMOUNTREMOVEDFROMCASHDRAWER
        End Get
    End Property
    Public ReadOnly Property TT_ENTERANYPARTOFTHEITEMNAME As String
        Get
            Return Dataservice.TT_ENTERANYPARTOFTHEITEMNAME
        End Get
    End Property
    ''' <summary>
    ''' TT_ENTERAPASSWORD and TT_ENTERYOURPASSWORD are separate members, as are the two user-name
    ''' prompts. A view must bind the one it means; neither getter falls back to the other when its
    ''' own text is empty.
    ''' </summary>
    Public ReadOnly Property TT_ENTERAPASSWORD As String
        Get
            Return Dataservice.TT_ENTERAPASSWORD
        End Get
    End Property
    Public ReadOnly Property TT_ENTERAUSERNAME As String
        Get
            Return Dataservice.TT_ENTERAUSERNAME
        End Get
    End Property
    Public ReadOnly Property TT_ENTERCASHTIPSRECEIVED As String
        Get
            Return Dataservice.TT_ENTERCASHTIPSRECEIVED
        End Get
    End Property
    Public ReadOnly Property TT_ENTERNAME As String
        Get
            Return Dataservice.TT_ENTERNAME
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEAMOUNT As String
        Get
            Return Dataservice.TT_ENTERTHEAMOUNT
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEAMOUNTLESSGRATUITY As String
        Get
            Return Dataservice.TT_ENTERTHEAMOUNTLESSGRATUITY
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEAMOUNTTENDERED As String
        Get
            Return Dataservice.TT_ENTERTHEAMOUNTTENDERED
        End Get
    End Property
    ''' <summary>
    ''' TT_ENTERTHEAMOUNTTENDEREDIN differs from TT_ENTERTHEAMOUNTTENDERED only by its trailing IN.
    ''' Nothing here adds the word that should follow, so the caller must append any currency name
    ''' the phrase needs.
    ''' </summary>
    Public ReadOnly Property TT_ENTERTHEAMOUNTTENDEREDIN As String
        Get
            Return Dataservice.TT_ENTERTHEAMOUNTTENDEREDIN
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEBADGEID As String
        Get
            Return Dataservice.TT_ENTERTHEBADGEID
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEBARTABNAME As String
        Get
            Return Dataservice.TT_ENTERTHEBARTABNAME
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHECARDNUMBER As String
        Get
            Return Dataservice.TT_ENTERTHECARDNUMBER
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHECERTIFICATEAMOUNT As String
        Get
            Return Dataservice.TT_ENTERTHECERTIFICATEAMOUNT
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHECHECKAMOUNT As String
        Get
            Return Dataservice.TT_ENTERTHECHECKAMOUNT
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHECHECKID As String
        Get
            Return Dataservice.TT_ENTERTHECHECKID
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHECOINSTOTAL As String
        Get
            Return Dataservice.TT_ENTERTHECOINSTOTAL
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHECURRENCYTOTAL As String
        Get
            Return Dataservice.TT_ENTERTHECURRENCYTOTAL
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHECUSTOMERNAME As String
        Get
            Return Dataservice.TT_ENTERTHECUSTOMERNAME
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEEXIRATIONDATE As String
        Get
            Return Dataservice.TT_ENTERTHEEXIRATIONDATE
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEGIFTCARDAMOUNT As String
        Get
            Return Dataservice.TT_ENTERTHEGIFTCARDAMOUNT
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEGIFTCARDIDORSWIPETHECARD As String
        Get
            Return Dataservice.TT_ENTERTHEGIFTCARDIDORSWIPETHECARD
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEGIFTCARDNUMBER As String
        Get
            Return Dataservice.TT_ENTERTHEGIFTCARDNUMBER
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEGIFTCERTIFICATEAMOUNT As String
        Get
            Return Dataservice.TT_ENTERTHEGIFTCERTIFICATEAMOUNT
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEGIFTCERTIFICATEID As String
        Get
            Return Dataservice.TT_ENTERTHEGIFTCERTIFICATEID
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEGRATUITY As String
        Get
            Return Dataservice.TT_ENTERTHEGRATUITY
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEGRATUITYAMOUNT As String
        Get
            Return Dataservice.TT_ENTERTHEGRATUITYAMOUNT
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEITEMNAME As String
        Get
            Return Dataservice.TT_ENTERTHEITEMNAME
        End Get
    End Property
    ''' <summary>
    ''' The mixed casing is part of the bound name, so an all-upper-case XAML path would not
    ''' resolve. An all-caps twin cannot be added alongside it, because VB treats names that differ
    ''' only in case as the same member.
    ''' </summary>
    Public ReadOnly Property TT_ENTERTHELoyaltyCardIdORSWIPETHECARD As String
        Get
            Return Dataservice.TT_ENTERTHELoyaltyCardIdORSWIPETHECARD
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEMESSAGE As String
        Get
            Return Dataservice.TT_ENTERTHEMESSAGE
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEMOBILEPHONENUMBERWITHAREACODETOSENDARECEIPTLINK As String
        Get
            Return Dataservice.TT_ENTERTHEMOBILEPHONENUMBERWITHAREACODETOSENDARECEIPTLINK
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHENUMBEROFADULTS As String
        Get
            Return Dataservice.TT_ENTERTHENUMBEROFADULTS
        End Get
    End Property
    ''' <summary>
    ''' The adults, children and guests prompts return text only; they return no count and validate
    ''' nothing. A guest count of 0 or a negative entry has to be caught by the input handling, not
    ''' here.
    ''' </summary>
    Public ReadOnly Property TT_ENTERTHENUMBEROFCHILDREN As String
        Get
            Return Dataservice.TT_ENTERTHENUMBEROFCHILDREN
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHENUMBEROFGUESTS As String
        Get
            Return Dataservice.TT_ENTERTHENUMBEROFGUESTS
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEORDERNOTES As String
        Get
            Return Dataservice.TT_ENTERTHEORDERNOTES
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEORDERNUMBER As String
        Get
            Return Dataservice.TT_ENTERTHEORDERNUMBER
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEPAGERID As String
        Get
            Return Dataservice.TT_ENTERTHEPAGERID
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEPAYMENTAMOUNT As String
        Get
            Return Dataservice.TT_ENTERTHEPAYMENTAMOUNT
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEPERCENTAGE As String
        Get
            Return Dataservice.TT_ENTERTHEPERCENTAGE
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEPHONENUMBER As String
        Get
            Return Dataservice.TT_ENTERTHEPHONENUMBER
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEPRICE As String
        Get
            Return Dataservice.TT_ENTERTHEPRICE
        End Get
    End Property
    ''' <summary>
    ''' TT_ENTERTHEPRICE, TT_ENTERTHEPRICEFOR and TT_ENTERTHEPRICEFOREACHITEM are three separate
    ''' reads. The FOR form comes back without the item name it leads into.
    ''' </summary>
    Public ReadOnly Property TT_ENTERTHEPRICEFOR As String
        Get
            Return Dataservice.TT_ENTERTHEPRICEFOR
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEPRICEFOREACHITEM As String
        Get
            Return Dataservice.TT_ENTERTHEPRICEFOREACHITEM
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEREFERENCENUMBER As String
        Get
            Return Dataservice.TT_ENTERTHEREFERENCENUMBER
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEROOMNUMBER As String
        Get
            Return Dataservice.TT_ENTERTHEROOMNUMBER
        End Get
    End Property
    ''' <summary>
    ''' The same casing rule applies here: bind to TT_ENTERTHETransactionId exactly as written.
    ''' </summary>
    Public ReadOnly Property TT_ENTERTHETransactionId As String
        Get
            Return Dataservice.TT_ENTERTHETransactionId
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEVOICEAUTHORIZATIONCODE As String
        Get
            Return Dataservice.TT_ENTERTHEVOICEAUTHORIZATIONCODE
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEWEBORDERREADYTIME As String
        Get
            Return Dataservice.TT_ENTERTHEWEBORDERREADYTIME
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTHEWEBORDERSTATUS As String
        Get
            Return Dataservice.TT_ENTERTHEWEBORDERSTATUS
        End Get
    End Property
    Public ReadOnly Property TT_ENTERTWOORMORECHARACTERSTOSEARCHBYNAMEORBARCODE As String
        Get
            ' The two-character minimum this prompt describes is not enforced by the getter. A
            ' one-character entry such as "a" is not rejected here, so the search code must check
            ' the length itself.
            Return Dataservice.TT_ENTERTWOORMORECHARACTERSTOSEARCHBYNAMEORBARCODE
        End Get
    End Property
    Public ReadOnly Property TT_ENTERYOURPASSWORD As String
        Get
            Return Dataservice.TT_ENTERYOURPASSWORD
        End Get
    End Property
    Public ReadOnly Property TT_ENTERYOURUSERNAME As String
        Get
            Return Dataservice.TT_ENTERYOURUSERNAME
        End Get
    End Property
    ''' <summary>
    ''' TT_ERROR and TT_ERRORSAVINGORDER return captions only. Reading them raises no exception of
    ''' their own and records nothing.
    ''' </summary>
    Public ReadOnly Property TT_ERROR As String
        Get
            Return Dataservice.TT_ERROR
        End Get
    End Property
    Public ReadOnly Property TT_ERRORSAVINGORDER As String
        Get
            Return Dataservice.TT_ERRORSAVINGORDER
        End Get
    End Property
    Public ReadOnly Property TT_EVALMSG As String
        Get
            Return Dataservice.TT_EVALMSG
        End Get
    End Property
    Public ReadOnly Property TT_EVENTPRICING As String
        Get
            Return Dataservice.TT_EVENTPRICING
        End Get
    End Property
    Public ReadOnly Property TT_EVENTPRICINGNONESELECTEDTEXT As String
        Get
            Return Dataservice.TT_EVENTPRICINGNONESELECTEDTEXT
        End Get
    End Property
    Public ReadOnly Property TT_EVERYONE As String
        Get
            Return Dataservice.TT_EVERYONE
        End Get
    End Property
    Public ReadOnly Property TT_EXACTCHANGE As String
        Get
            Return Dataservice.TT_EXACTCHANGE
        End Get
    End Property
    Public ReadOnly Property TT_EXCLUDEDISCOUNTS As String
        Get
            Return Dataservice.TT_EXCLUDEDISCOUNTS
        End Get
    End Property
    Public ReadOnly Property TT_EXISTINGORDERUPDATE As String
        Get
            Return Dataservice.TT_EXISTINGORDERUPDATE
        End Get
    End Property
    Public ReadOnly Property TT_EXITDESIGNER As String
        Get
            Return Dataservice.TT_EXITDESIGNER
        End Get
    End Property
    Public ReadOnly Property TT_EXPIRED As String
        Get
            Return Dataservice.TT_EXPIRED
        End Get
    End Property
    Public ReadOnly Property TT_EXPIRES As String
        Get
            Return Dataservice.TT_EXPIRES
        End Get
    End Property
    Public ReadOnly Property TT_EXTENSION As String
        Get
            Return Dataservice.TT_EXTENSION
        End Get
    End Property
    Public ReadOnly Property TT_FAVORITES As String
        Get
            Return Dataservice.TT_FAVORITES
        End Get
    End Property
    Public ReadOnly Property TT_FILTERBYNAMEADDRESSORPHONE As String
        Get
            Return Dataservice.TT_FILTERBYNAMEADDRESSORPHONE
        End Get
    End Property
    Public ReadOnly Property TT_FINGERPRINT As String
        Get
            Return Dataservice.TT_FINGERPRINT
        End Get
    End Property
    Public ReadOnly Property TT_FINISHED As String
        Get
            Return Dataservice.TT_FINISHED
        End Get
    End Property
    Public ReadOnly Property TT_FIRSTNAME As String
        Get
            Return Dataservice.TT_FIRSTNAME
        End Get
    End Property
    Public ReadOnly Property TT_FIRSTORDER As String
        Get
            Return Dataservice.TT_FIRSTORDER
        End Get
    End Property
    Public ReadOnly Property TT_FIXEDAMOUNT As String
        Get
            Return Dataservice.TT_FIXEDAMOUNT
        End Get
    End Property
    Public ReadOnly Property TT_FIXEDDISCOUNT As String
        Get
            Return Dataservice.TT_FIXEDDISCOUNT
        End Get
    End Property
    Public ReadOnly Property TT_FIXEDDISCOUNTS As String
        Get
            Return Dataservice.TT_FIXEDDISCOUNTS
        End Get
    End Property
    Public ReadOnly Property TT_FOCUSTHEQRCODEANDTOUCH As String
        Get
            Return Dataservice.TT_FOCUSTHEQRCODEANDTOUCH
        End Get
    End Property
    Public ReadOnly Property TT_FOREIGNCURRENCYTRANSACTION As String
        Get
            Return Dataservice.TT_FOREIGNCURRENCYTRANSACTION
        End Get
    End Property
    Public ReadOnly Property TT_FOREIGNEXCHANGETRANSACTION As String
        Get
            Return Dataservice.TT_FOREIGNEXCHANGETRANSACTION
        End Get
    End Property
    ''' <summary>
    ''' A price of 0 is not turned into this caption here. The code that displays a price decides
    ''' whether to show TT_FREE in place of an amount such as 0.00.
    ''' </summary>
    Public ReadOnly Property TT_FREE As String
        Get
            Return Dataservice.TT_FREE
        End Get
    End Property
    Public ReadOnly Property TT_GETFOLIOS As String
        Get
            Return Dataservice.TT_GETFOLIOS
        End Get
    End Property
    Public ReadOnly Property TT_GETRESERVATIONS As String
        Get
            Return Dataservice.TT_GETRESERVATIONS
        End Get
    End Property
    ''' <summary>
    ''' The TT_GIFTCARD... captions and the two TT_GIFTCERTIFICATE... captions are each read
    ''' separately. No gift card or certificate data is looked up by any of them.
    ''' </summary>
    Public ReadOnly Property TT_GIFTCARD As String
        Get
            Return Dataservice.TT_GIFTCARD
        End Get
    End Property
    Public ReadOnly Property TT_GIFTCARDCASHOUT As String
        Get
            Return Dataservice.TT_GIFTCARDCASHOUT
        End Get
    End Property
    Public ReadOnly Property TT_GIFTCARDRETURN As String
        Get
            Return Dataservice.TT_GIFTCARDRETURN
        End Get
    End Property
    Public ReadOnly Property TT_GIFTCARDS As String
        Get
            Return Dataservice.TT_GIFTCARDS
        End Get
    End Property
    Public ReadOnly Property TT_GIFTCARDSERVICE As String
        Get
            Return Dataservice.TT_GIFTCARDSERVICE
        End Get
    End Property
    Public ReadOnly Property TT_GIFTCARDSTATUS As String
        Get
            Return Dataservice.TT_GIFTCARDSTATUS
        End Get
    End Property
    Public ReadOnly Property TT_GIFTCARDTRANSACTION As String
        Get
            Return Dataservice.TT_GIFTCARDTRANSACTION
        End Get
    End Property
    Public ReadOnly Property TT_GIFTCERTIFICATE As String
        Get
            Return Dataservice.TT_GIFTCERTIFICATE
        End Get
    End Property
    Public ReadOnly Property TT_GIFTCERTIFICATES As String
        Get
            Return Dataservice.TT_GIFTCERTIFICATES
        End Get
    End Property
    ''' <summary>
    ''' TT_GRANDTOTAL is the label beside a total, not the total itself. No amount is summed
    ''' anywhere in this region.
    ''' </summary>
    Public ReadOnly Property TT_GRANDTOTAL As String
        Get
            Return Dataservice.TT_GRANDTOTAL
        End Get
    End Property
    Public ReadOnly Property TT_GRATUITIES As String
        Get
            Return Dataservice.TT_GRATUITIES
        End Get
    End Property
    ''' <summary>
    ''' TT_GRATUITY and TT_GRATUITIES are singular and plural as two members. Nothing here picks one
    ''' from a count, so showing one tip versus three means binding one or the other explicitly.
    ''' </summary>
    Public ReadOnly Property TT_GRATUITY As String
        Get
            Return Dataservice.TT_GRATUITY
        End Get
    End Property
    Public ReadOnly Property TT_GRATUITYDETAILS As String
        Get
            Return Dataservice.TT_GRATUITYDETAILS
        End Get
    End Property
    Public ReadOnly Property TT_GUEST As String
        Get
            Return Dataservice.TT_GUEST
        End Get
    End Property
    ''' <summary>
    ''' The digit is part of the name, so to the binding engine TT_GUESTCHECK2 through
    ''' TT_GUESTCHECK5 are four unrelated properties. A view that picks a guest check by number at
    ''' runtime needs code that maps, for example, 3 to TT_GUESTCHECK3, since there is no indexed
    ''' access here.
    ''' </summary>
    Public ReadOnly Property TT_GUESTCHECK2 As String
        Get
            Return Dataservice.TT_GUESTCHECK2
        End Get
    End Property
    Public ReadOnly Property TT_GUESTCHECK3 As String
        Get
            Return Dataservice.TT_GUESTCHECK3
        End Get
    End Property
    Public ReadOnly Property TT_GUESTCHECK4 As String
        Get
            Return Dataservice.TT_GUESTCHECK4
        End Get
    End Property
    Public ReadOnly Property TT_GUESTCHECK5 As String
        Get
            Return Dataservice.TT_GUESTCHECK5
        End Get
    End Property
    Public ReadOnly Property TT_GUESTNAME As String
        Get
            Return Dataservice.TT_GUESTNAME
        End Get
    End Property
    ''' <summary>
    ''' TT_GUESTS sorts after TT_GUESTNAME because N precedes S. The TT_GUESTCHECK entries come
    ''' before both because C precedes N.
    ''' </summary>
    Public ReadOnly Property TT_GUESTS As String
        Get
            Return Dataservice.TT_GUESTS
        End Get
    End Property
    Public ReadOnly Property TT_HELP As String
        Get
            Return Dataservice.TT_HELP
        End Get
    End Property
    ''' <summary>
    ''' TT_HIDE and TT_HIDEBUTTON are captions. Reading them hides nothing, and a visibility binding
    ''' would need a Boolean from some other member.
    ''' </summary>
    Public ReadOnly Property TT_HIDE As String
        Get
            Return Dataservice.TT_HIDE
        End Get
    End Property
    Public ReadOnly Property TT_HIDEBUTTON As String
        Get
            Return Dataservice.TT_HIDEBUTTON
        End Get
    End Property
    Public ReadOnly Property TT_HOLDALL As String
        Get
            Return Dataservice.TT_HOLDALL
        End Get
    End Property
    Public ReadOnly Property TT_HOLDITEM As String
        Get
            Return Dataservice.TT_HOLDITEM
        End Get
    End Property
    Public ReadOnly Property TT_HOT As String
        Get
            Return Dataservice.TT_HOT
        End Get
    End Property
    ''' <summary>
    ''' TT_HOUR and TT_HOURS are fixed, separate strings, and no plural is formed from a number
    ''' here. A duration of 1 must be shown with TT_HOUR and a duration of 2 with TT_HOURS by the
    ''' code doing the display, and likewise for TT_DAYS.
    ''' </summary>
    Public ReadOnly Property TT_HOUR As String
        Get
            Return Dataservice.TT_HOUR
        End Get
    End Property
    Public ReadOnly Property TT_HOURS As String
        Get
            Return Dataservice.TT_HOURS
        End Get
    End Property
    Public ReadOnly Property TT_HOURSWORKED As String
        Get
            Return Dataservice.TT_HOURSWORKED
        End Get
    End Property
    ''' <summary>
    ''' Nothing here inserts an amount into this text. Any total the customer is agreeing to must be
    ''' displayed by a separate binding or joined to this caption by the caller.
    ''' </summary>
    Public ReadOnly Property TT_IAGREETOCHARGETHEABOVETOTAL As String
        Get
            Return Dataservice.TT_IAGREETOCHARGETHEABOVETOTAL
        End Get
    End Property
    Public ReadOnly Property TT_IMAGEONLY As String
        Get
            Return Dataservice.TT_IMAGEONLY
        End Get
    End Property
    Public ReadOnly Property TT_IN As String
        Get
            Return Dataservice.TT_IN
        End Get
    End Property
    Public ReadOnly Property TT_INCLUDETAX As String
        Get
            Return Dataservice.TT_INCLUDETAX
        End Get
    End Property
    ''' <summary>
    ''' Reading this caption does not detect or answer a call. It returns whatever text Dataservice
    ''' holds for the member of the same name.
    ''' </summary>
    Public ReadOnly Property TT_INCOMINGCALL As String
        Get
            Return Dataservice.TT_INCOMINGCALL
        End Get
    End Property
    Public ReadOnly Property TT_INFO As String
        Get
            Return Dataservice.TT_INFO
        End Get
    End Property
    ''' <summary>
    ''' This returns the caption for an installation identifier, not the identifier. The getter
    ''' reads no device or installation data.
    ''' </summary>
    Public ReadOnly Property TT_INSTALLATIONID As String
        Get
            Return Dataservice.TT_INSTALLATIONID
        End Get
    End Property
    Public ReadOnly Property TT_INSUFFICIENTQUANTITY As String
        Get
            ' This is the last caption in the region, so a new name that sorts after it in
            ' case-insensitive order goes below this point. Like the others, this getter checks no
            ' stock: a request for 3 with 2 on hand must be detected by the code that then shows
            ' this text.
            Return Dataservice.TT_INSUFFICIENTQUANTITY
        End Get
    End Property
#End Region

End Class
End Namespace
