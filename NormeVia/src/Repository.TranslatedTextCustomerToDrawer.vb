' Stores a series of string values, one per property, and raises a change notice through
' RaisePropertyChanged whenever a setter receives a value that differs from the one held. Each
' property can be reached both on Repository and through IRepository. All of them follow one
' pattern. The getter returns the backing field unchanged. The setter compares the held and new
' values with ordinal String.Equals, writes the field only when they differ, and then passes the
' matching PropertyName member to RaisePropertyChanged, the one call that every setter shares.
Imports Welsanex.PosLibrary
Imports LormeTia
Imports HttpClientAPI
Imports Microsoft.AppCenter.Analytics
Imports PosExtensions
Imports System.ComponentModel
Imports DalneTra

Partial Public Class Repository
    Implements INotifyPropertyChanged, IRepository

    ''' <summary>
    ''' The property, its backing field and the PropertyName member passed in the setter all
    ''' carry the same name. When adding or copying a block, change all three together, or the
    ''' notice would go out for a different text than the one that changed.
    ''' </summary>
    Public Property TT_CUSTOMERBLOCKED As String Implements IRepository.TT_CUSTOMERBLOCKED
        Get
            ' Reading never raises a notice or changes state, so a binding may read the text
            ' as often as it needs.
            Return _TT_CUSTOMERBLOCKED
        End Get
        Set(value As String)
            ' The comparison is ordinal: it compares characters exactly, is case-sensitive and
            ' does not depend on the device culture. For example, changing "Date" to "date"
            ' raises a notice, while setting "Date" again does not.
            If Not String.Equals(_TT_CUSTOMERBLOCKED, value, System.StringComparison.Ordinal) Then
                ' The check must run before this assignment. If the field were written first,
                ' the comparison would always find equal values and no notice would ever go
                ' out.
                _TT_CUSTOMERBLOCKED = value
                ' The notice is raised after the field is written, so any handler that reads
                ' the property back gets the new text. Each real change raises exactly one
                ' notice.
                RaisePropertyChanged(PropertyName.TT_CUSTOMERBLOCKED)
            End If

        End Set
    End Property
    ''' <summary>
    ''' The Implements clause ties this property to the IRepository member it names. Code that holds
    ''' the object only as IRepository therefore runs this same getter and setter and causes the
    ''' same notice.
    ''' </summary>
    Public Property TT_CUSTOMERIMAGE As String Implements IRepository.TT_CUSTOMERIMAGE
        Get
            ' .NET strings cannot be changed in place, so returning the stored reference gives no
            ' caller a way to alter the held text. Only the setter can replace it.
            Return _TT_CUSTOMERIMAGE
        End Get
        Set(value As String)
            ' Ordinal equality does no trimming, so "Image" and "Image " count as different,
            ' and setting one after the other raises a notice.
            If Not String.Equals(_TT_CUSTOMERIMAGE, value, System.StringComparison.Ordinal) Then
                ' The field stores the caller's string reference. If the caller later assigns
                ' another string to its own variable, the text held here stays as it was.
                _TT_CUSTOMERIMAGE = value
                ' Nothing here catches an exception, so an exception raised during this call
                ' reaches the caller of the setter. By then the field already holds the new text.
                ' Setting that same text again as a retry finds the values equal and raises
                ' nothing.
                RaisePropertyChanged(PropertyName.TT_CUSTOMERIMAGE)
            End If

        End Set
    End Property
    ''' <summary>
    ''' To add a block like this one, IRepository needs a member of this name for the Implements
    ''' clause, and PropertyName needs one for the setter's argument. The code does not compile if
    ''' either is absent.
    ''' </summary>
    Public Property TT_CUSTOMERINFORMATION As String Implements IRepository.TT_CUSTOMERINFORMATION
        Get
            ' The getter has no fallback. A text that was never set, or was set to Nothing, comes
            ' back as Nothing, and callers that use members such as Length must allow for that.
            Return _TT_CUSTOMERINFORMATION
        End Get
        Set(value As String)
            ' Because the comparison ignores culture, the same pair of strings gives the same
            ' result on every device, whatever its language setting.
            If Not String.Equals(_TT_CUSTOMERINFORMATION, value, System.StringComparison.Ordinal) Then
                ' When the values are equal, the If skips this write. The field then keeps its
                ' existing string instance rather than the one just passed in.
                _TT_CUSTOMERINFORMATION = value
                ' Only the PropertyName member is passed, not the old or the new text. A handler
                ' learns which text changed and must read the property to get the new value. The
                ' previous value is not available to it.
                RaisePropertyChanged(PropertyName.TT_CUSTOMERINFORMATION)
            End If

        End Set
    End Property
    Public Property TT_CUSTOMERLOOKUP As String Implements IRepository.TT_CUSTOMERLOOKUP
        Get
            Return _TT_CUSTOMERLOOKUP
        End Get
        Set(value As String)
            ' String.Equals treats two Nothing values as equal but treats Nothing and an empty
            ' string as different. Going from Nothing to "" therefore raises a notice, even
            ' though both may show as blank.
            If Not String.Equals(_TT_CUSTOMERLOOKUP, value, System.StringComparison.Ordinal) Then
                ' Moving from any text to Nothing also counts as a change. For example, "Lookup"
                ' to Nothing raises one notice, because an equal result needs two Nothing values
                ' or two strings with the same characters.
                _TT_CUSTOMERLOOKUP = value
                ' A handler for this notice may set this property to yet another value. The setter
                ' then runs again inside this call and raises a second notice before the first
                ' call returns.
                RaisePropertyChanged(PropertyName.TT_CUSTOMERLOOKUP)
            End If

        End Set
    End Property
    Public Property TT_CUSTOMERNAME As String Implements IRepository.TT_CUSTOMERNAME
        Get
            Return _TT_CUSTOMERNAME
        End Get
        Set(value As String)
            ' The setter accepts any string, Nothing included, with no length limit or
            ' validation. The field keeps exactly what was assigned.
            If Not String.Equals(_TT_CUSTOMERNAME, value, System.StringComparison.Ordinal) Then
                ' The If guards the write and the notice together, so through this setter the
                ' field never changes without a notice and a notice never goes out without a
                ' change.
                _TT_CUSTOMERNAME = value
                RaisePropertyChanged(PropertyName.TT_CUSTOMERNAME)
            End If

        End Set
    End Property
    Public Property TT_CUSTOMERNOTES As String Implements IRepository.TT_CUSTOMERNOTES
        Get
            ' The value returned is exactly the last string that passed the check. No formatting,
            ' trimming or lookup happens on the way out.
            Return _TT_CUSTOMERNOTES
        End Get
        Set(value As String)
            ' Multi-line texts compare their line breaks literally. A carriage return followed by
            ' a line feed differs from a lone line feed, so switching a text from one style to the
            ' other raises a notice even if it looks the same.
            If Not String.Equals(_TT_CUSTOMERNOTES, value, System.StringComparison.Ordinal) Then
                _TT_CUSTOMERNOTES = value
                RaisePropertyChanged(PropertyName.TT_CUSTOMERNOTES)
            End If

        End Set
    End Property
    Public Property TT_CUSTOMERRECEIPT As String Implements IRepository.TT_CUSTOMERRECEIPT
        Get
            Return _TT_CUSTOMERRECEIPT
        End Get
        Set(value As String)
            ' Setting the same text again, for example when all texts are loaded a second
            ' time, raises nothing, so bound screens are not refreshed for an unchanged value.
            If Not String.Equals(_TT_CUSTOMERRECEIPT, value, System.StringComparison.Ordinal) Then
                _TT_CUSTOMERRECEIPT = value
                RaisePropertyChanged(PropertyName.TT_CUSTOMERRECEIPT)
            End If

        End Set
    End Property
    Public Property TT_CUSTOMERSINCE As String Implements IRepository.TT_CUSTOMERSINCE
        Get
            Return _TT_CUSTOMERSINCE
        End Get
        Set(value As String)
            ' A two-way binding that writes the shown text back into this property finds it
            ' equal and raises no further notice, so the write-back cannot start a loop of
            ' updates.
            If Not String.Equals(_TT_CUSTOMERSINCE, value, System.StringComparison.Ordinal) Then
                _TT_CUSTOMERSINCE = value
                RaisePropertyChanged(PropertyName.TT_CUSTOMERSINCE)
            End If

        End Set
    End Property
    Public Property TT_CUSTOMERTYPE As String Implements IRepository.TT_CUSTOMERTYPE
        Get
            Return _TT_CUSTOMERTYPE
        End Get
        Set(value As String)
            ' Each property touches only its own field and its own notice. Setting one text
            ' never raises a notice for any other text.
            If Not String.Equals(_TT_CUSTOMERTYPE, value, System.StringComparison.Ordinal) Then
                _TT_CUSTOMERTYPE = value
                RaisePropertyChanged(PropertyName.TT_CUSTOMERTYPE)
            End If

        End Set
    End Property
    Public Property TT_CUSTOMPAYMENT As String Implements IRepository.TT_CUSTOMPAYMENT
        Get
            Return _TT_CUSTOMPAYMENT
        End Get
        Set(value As String)
            ' A no-break space and an ordinary space are different characters. Two texts that
            ' differ only in which of these sits between two words compare unequal, and swapping
            ' one for the other raises a notice.
            If Not String.Equals(_TT_CUSTOMPAYMENT, value, System.StringComparison.Ordinal) Then
                _TT_CUSTOMPAYMENT = value
                RaisePropertyChanged(PropertyName.TT_CUSTOMPAYMENT)
            End If

        End Set
    End Property
    Public Property TT_DARKBACKGROUND As String Implements IRepository.TT_DARKBACKGROUND
        Get
            Return _TT_DARKBACKGROUND
        End Get
        Set(value As String)
            ' Invisible characters count as well. A text with a zero-width space somewhere inside
            ' differs from the same text without it, so adding or removing one raises a notice.
            If Not String.Equals(_TT_DARKBACKGROUND, value, System.StringComparison.Ordinal) Then
                _TT_DARKBACKGROUND = value
                RaisePropertyChanged(PropertyName.TT_DARKBACKGROUND)
            End If

        End Set
    End Property
    Public Property TT_DATABASE As String Implements IRepository.TT_DATABASE
        Get
            Return _TT_DATABASE
        End Get
        Set(value As String)
            ' Ordinal comparison treats a precomposed accented letter and the same letter
            ' built from a base character plus a combining mark as different. Swapping one
            ' form for the other raises a notice, even though both look alike on screen.
            If Not String.Equals(_TT_DATABASE, value, System.StringComparison.Ordinal) Then
                _TT_DATABASE = value
                RaisePropertyChanged(PropertyName.TT_DATABASE)
            End If

        End Set
    End Property
    Public Property TT_DATABASEUPDATEINPROGRESS As String Implements IRepository.TT_DATABASEUPDATEINPROGRESS
        Get
            Return _TT_DATABASEUPDATEINPROGRESS
        End Get
        Set(value As String)
            ' Strings of different lengths can never compare equal here. For example, "Update" to
            ' "Updates" adds one character, and this check always treats that as a change.
            If Not String.Equals(_TT_DATABASEUPDATEINPROGRESS, value, System.StringComparison.Ordinal) Then
                _TT_DATABASEUPDATEINPROGRESS = value
                ' This call comes after every real change, whatever is subscribed at the time. The
                ' new text is already stored before it runs.
                RaisePropertyChanged(PropertyName.TT_DATABASEUPDATEINPROGRESS)
            End If

        End Set
    End Property
    Public Property TT_DATE As String Implements IRepository.TT_DATE
        Get
            Return _TT_DATE
        End Get
        Set(value As String)
            ' The comparison is by content, not by reference. Replacing the text with a
            ' different string instance that holds the same characters raises nothing.
            If Not String.Equals(_TT_DATE, value, System.StringComparison.Ordinal) Then
                ' Setting "Date", then "date", then "Date" again raises three notices, because
                ' each value differs from the one held just before it. The text ends where it
                ' began, yet listeners saw three changes.
                _TT_DATE = value
                RaisePropertyChanged(PropertyName.TT_DATE)
            End If

        End Set
    End Property
    Public Property TT_DATEBLOCKED As String Implements IRepository.TT_DATEBLOCKED
        Get
            Return _TT_DATEBLOCKED
        End Get
        Set(value As String)
            ' Letters from different scripts that look alike, such as a Latin A and a Cyrillic A,
            ' are different characters. They compare unequal here.
            If Not String.Equals(_TT_DATEBLOCKED, value, System.StringComparison.Ordinal) Then
                _TT_DATEBLOCKED = value
                RaisePropertyChanged(PropertyName.TT_DATEBLOCKED)
            End If

        End Set
    End Property
    Public Property TT_DATEISSUED As String Implements IRepository.TT_DATEISSUED
        Get
            Return _TT_DATEISSUED
        End Get
        Set(value As String)
            ' A hyphen and an en dash are different characters, so replacing one with the other in
            ' this text raises a notice.
            If Not String.Equals(_TT_DATEISSUED, value, System.StringComparison.Ordinal) Then
                _TT_DATEISSUED = value
                RaisePropertyChanged(PropertyName.TT_DATEISSUED)
            End If

        End Set
    End Property
    Public Property TT_DATESOLD As String Implements IRepository.TT_DATESOLD
        Get
            Return _TT_DATESOLD
        End Get
        Set(value As String)
            ' Emptying the text counts as a change. Going from "Sold" to "" raises one notice, and
            ' setting "" again after that raises none.
            If Not String.Equals(_TT_DATESOLD, value, System.StringComparison.Ordinal) Then
                _TT_DATESOLD = value
                RaisePropertyChanged(PropertyName.TT_DATESOLD)
            End If

        End Set
    End Property
    Public Property TT_DAYS As String Implements IRepository.TT_DAYS
        Get
            Return _TT_DAYS
        End Get
        Set(value As String)
            ' Full-width digits and letters differ from their ordinary forms under ordinal
            ' comparison. For example, "7" and a full-width seven are not equal, so a swap raises
            ' a notice.
            If Not String.Equals(_TT_DAYS, value, System.StringComparison.Ordinal) Then
                _TT_DAYS = value
                RaisePropertyChanged(PropertyName.TT_DAYS)
            End If

        End Set
    End Property
    Public Property TT_DEACTIVATE As String Implements IRepository.TT_DEACTIVATE
        Get
            Return _TT_DEACTIVATE
        End Get
        Set(value As String)
            ' A tab and a space are different characters. Texts that differ only in the kind of
            ' gap between two words compare unequal.
            If Not String.Equals(_TT_DEACTIVATE, value, System.StringComparison.Ordinal) Then
                _TT_DEACTIVATE = value
                RaisePropertyChanged(PropertyName.TT_DEACTIVATE)
            End If

        End Set
    End Property
    Public Property TT_DEBITSALE As String Implements IRepository.TT_DEBITSALE
        Get
            Return _TT_DEBITSALE
        End Get
        Set(value As String)
            ' The comparison never expands one letter into two. "ß" and "ss" are unequal here, so
            ' changing from one spelling to the other raises a notice.
            If Not String.Equals(_TT_DEBITSALE, value, System.StringComparison.Ordinal) Then
                _TT_DEBITSALE = value
                RaisePropertyChanged(PropertyName.TT_DEBITSALE)
            End If

        End Set
    End Property
    Public Property TT_DEDUCT As String Implements IRepository.TT_DEDUCT
        Get
            Return _TT_DEDUCT
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DEDUCT, value, System.StringComparison.Ordinal) Then
                _TT_DEDUCT = value
                RaisePropertyChanged(PropertyName.TT_DEDUCT)
            End If

        End Set
    End Property
    Public Property TT_DEDUCTED As String Implements IRepository.TT_DEDUCTED
        Get
            Return _TT_DEDUCTED
        End Get
        Set(value As String)
            ' The strings are compared as UTF-16 code units. A character outside the basic plane
            ' takes two units and equals only the same pair of units.
            If Not String.Equals(_TT_DEDUCTED, value, System.StringComparison.Ordinal) Then
                _TT_DEDUCTED = value
                RaisePropertyChanged(PropertyName.TT_DEDUCTED)
            End If

        End Set
    End Property
    Public Property TT_DEFAULTATTHISSTATION As String Implements IRepository.TT_DEFAULTATTHISSTATION
        Get
            Return _TT_DEFAULTATTHISSTATION
        End Get
        Set(value As String)
            ' A straight apostrophe and a typographic apostrophe are different characters. Texts
            ' that differ only in that mark count as a change.
            If Not String.Equals(_TT_DEFAULTATTHISSTATION, value, System.StringComparison.Ordinal) Then
                _TT_DEFAULTATTHISSTATION = value
                RaisePropertyChanged(PropertyName.TT_DEFAULTATTHISSTATION)
            End If

        End Set
    End Property
    Public Property TT_DEFAULTNUMBEROFGUESTS As String Implements IRepository.TT_DEFAULTNUMBEROFGUESTS
        Get
            Return _TT_DEFAULTNUMBEROFGUESTS
        End Get
        Set(value As String)
            ' The text is compared as characters, even when it holds digits, and never as a
            ' number. "2" and "02" are unequal, so changing one to the other raises a notice.
            If Not String.Equals(_TT_DEFAULTNUMBEROFGUESTS, value, System.StringComparison.Ordinal) Then
                _TT_DEFAULTNUMBEROFGUESTS = value
                RaisePropertyChanged(PropertyName.TT_DEFAULTNUMBEROFGUESTS)
            End If

        End Set
    End Property
    ''' <summary>
    ''' The setter is public, so any code holding a Repository can replace this text at any time.
    ''' Nothing in this block limits how often it is written.
    ''' </summary>
    Public Property TT_DELAY As String Implements IRepository.TT_DELAY
        Get
            Return _TT_DELAY
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DELAY, value, System.StringComparison.Ordinal) Then
                _TT_DELAY = value
                RaisePropertyChanged(PropertyName.TT_DELAY)
            End If

        End Set
    End Property
    Public Property TT_DELAYORDER As String Implements IRepository.TT_DELAYORDER
        Get
            Return _TT_DELAYORDER
        End Get
        Set(value As String)
            ' Whether a notice goes out depends only on the held string and the new string. It
            ' does not depend on who sets the value or how often it has been set before.
            If Not String.Equals(_TT_DELAYORDER, value, System.StringComparison.Ordinal) Then
                _TT_DELAYORDER = value
                RaisePropertyChanged(PropertyName.TT_DELAYORDER)
            End If

        End Set
    End Property
    Public Property TT_DELETE As String Implements IRepository.TT_DELETE
        Get
            Return _TT_DELETE
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DELETE, value, System.StringComparison.Ordinal) Then
                _TT_DELETE = value
                RaisePropertyChanged(PropertyName.TT_DELETE)
            End If

        End Set
    End Property
    Public Property TT_DELETECURRENTASSIGNMENT As String Implements IRepository.TT_DELETECURRENTASSIGNMENT
        Get
            Return _TT_DELETECURRENTASSIGNMENT
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DELETECURRENTASSIGNMENT, value, System.StringComparison.Ordinal) Then
                _TT_DELETECURRENTASSIGNMENT = value
                RaisePropertyChanged(PropertyName.TT_DELETECURRENTASSIGNMENT)
            End If

        End Set
    End Property
    Public Property TT_DELETEWHENENDOFDAYISRUN As String Implements IRepository.TT_DELETEWHENENDOFDAYISRUN
        Get
            Return _TT_DELETEWHENENDOFDAYISRUN
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DELETEWHENENDOFDAYISRUN, value, System.StringComparison.Ordinal) Then
                _TT_DELETEWHENENDOFDAYISRUN = value
                RaisePropertyChanged(PropertyName.TT_DELETEWHENENDOFDAYISRUN)
            End If

        End Set
    End Property
    Public Property TT_DELIVERIES As String Implements IRepository.TT_DELIVERIES
        Get
            Return _TT_DELIVERIES
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DELIVERIES, value, System.StringComparison.Ordinal) Then
                ' The shared String.Equals form is used, so a Nothing field or a Nothing value
                ' never throws here, as calling Equals on the field itself would when the field is
                ' Nothing.
                _TT_DELIVERIES = value
                RaisePropertyChanged(PropertyName.TT_DELIVERIES)
            End If

        End Set
    End Property
    Public Property TT_DELIVERIESOUT As String Implements IRepository.TT_DELIVERIESOUT
        Get
            Return _TT_DELIVERIESOUT
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DELIVERIESOUT, value, System.StringComparison.Ordinal) Then
                _TT_DELIVERIESOUT = value
                RaisePropertyChanged(PropertyName.TT_DELIVERIESOUT)
            End If

        End Set
    End Property
    Public Property TT_DELIVERY As String Implements IRepository.TT_DELIVERY
        Get
            Return _TT_DELIVERY
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DELIVERY, value, System.StringComparison.Ordinal) Then
                ' Loading a full set of texts raises one notice for each text that actually
                ' changes. If only three of the values assigned differ from those held, exactly
                ' three notices go out.
                _TT_DELIVERY = value
                RaisePropertyChanged(PropertyName.TT_DELIVERY)
            End If

        End Set
    End Property
    Public Property TT_DELIVERYCHARGE As String Implements IRepository.TT_DELIVERYCHARGE
        Get
            Return _TT_DELIVERYCHARGE
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DELIVERYCHARGE, value, System.StringComparison.Ordinal) Then
                ' A value made only of whitespace is kept as it is. " " differs from both "" and
                ' Nothing, and it raises a notice when it replaces either.
                _TT_DELIVERYCHARGE = value
                RaisePropertyChanged(PropertyName.TT_DELIVERYCHARGE)
            End If

        End Set
    End Property
    Public Property TT_DELIVERYCHARGEDETAILS As String Implements IRepository.TT_DELIVERYCHARGEDETAILS
        Get
            Return _TT_DELIVERYCHARGEDETAILS
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DELIVERYCHARGEDETAILS, value, System.StringComparison.Ordinal) Then
                _TT_DELIVERYCHARGEDETAILS = value
                RaisePropertyChanged(PropertyName.TT_DELIVERYCHARGEDETAILS)
            End If

        End Set
    End Property
    Public Property TT_DELIVERYCHARGES As String Implements IRepository.TT_DELIVERYCHARGES
        Get
            Return _TT_DELIVERYCHARGES
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DELIVERYCHARGES, value, System.StringComparison.Ordinal) Then
                ' The check compares the new value with the field's current value, not with the
                ' last value passed in. An equal assignment that was skipped leaves nothing behind
                ' that could affect the next comparison.
                _TT_DELIVERYCHARGES = value
                RaisePropertyChanged(PropertyName.TT_DELIVERYCHARGES)
            End If

        End Set
    End Property
    Public Property TT_DELIVERYCOMPLETE As String Implements IRepository.TT_DELIVERYCOMPLETE
        Get
            Return _TT_DELIVERYCOMPLETE
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DELIVERYCOMPLETE, value, System.StringComparison.Ordinal) Then
                _TT_DELIVERYCOMPLETE = value
                RaisePropertyChanged(PropertyName.TT_DELIVERYCOMPLETE)
            End If

        End Set
    End Property
    Public Property TT_DELIVERYOUT As String Implements IRepository.TT_DELIVERYOUT
        Get
            Return _TT_DELIVERYOUT
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DELIVERYOUT, value, System.StringComparison.Ordinal) Then
                _TT_DELIVERYOUT = value
                RaisePropertyChanged(PropertyName.TT_DELIVERYOUT)
            End If

        End Set
    End Property
    Public Property TT_DELIVERYSENTOUT As String Implements IRepository.TT_DELIVERYSENTOUT
        Get
            Return _TT_DELIVERYSENTOUT
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DELIVERYSENTOUT, value, System.StringComparison.Ordinal) Then
                ' A handler may set a different text from inside this notice. That text's own
                ' notice is then raised within this one, and each field is updated on its own.
                _TT_DELIVERYSENTOUT = value
                RaisePropertyChanged(PropertyName.TT_DELIVERYSENTOUT)
            End If

        End Set
    End Property
    Public Property TT_DELIVERYTRANSFERRED As String Implements IRepository.TT_DELIVERYTRANSFERRED
        Get
            Return _TT_DELIVERYTRANSFERRED
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DELIVERYTRANSFERRED, value, System.StringComparison.Ordinal) Then
                ' Assigning one property's value to another, as in A = B, stores the same string
                ' reference in both fields. Setting B later replaces only B's field, and A keeps
                ' the earlier text.
                _TT_DELIVERYTRANSFERRED = value
                RaisePropertyChanged(PropertyName.TT_DELIVERYTRANSFERRED)
            End If

        End Set
    End Property
    Public Property TT_DEPOSIT As String Implements IRepository.TT_DEPOSIT
        Get
            Return _TT_DEPOSIT
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DEPOSIT, value, System.StringComparison.Ordinal) Then
                _TT_DEPOSIT = value
                RaisePropertyChanged(PropertyName.TT_DEPOSIT)
            End If

        End Set
    End Property
    Public Property TT_DEPOSITTYPE As String Implements IRepository.TT_DEPOSITTYPE
        Get
            Return _TT_DEPOSITTYPE
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DEPOSITTYPE, value, System.StringComparison.Ordinal) Then
                _TT_DEPOSITTYPE = value
                RaisePropertyChanged(PropertyName.TT_DEPOSITTYPE)
            End If

        End Set
    End Property
    Public Property TT_DESIGNER As String Implements IRepository.TT_DESIGNER
        Get
            Return _TT_DESIGNER
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DESIGNER, value, System.StringComparison.Ordinal) Then
                ' Case matters outside the Latin alphabet too. Upper-case and lower-case Greek or
                ' Cyrillic letters compare unequal here.
                _TT_DESIGNER = value
                RaisePropertyChanged(PropertyName.TT_DESIGNER)
            End If

        End Set
    End Property
    Public Property TT_DETAILS As String Implements IRepository.TT_DETAILS
        Get
            Return _TT_DETAILS
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DETAILS, value, System.StringComparison.Ordinal) Then
                _TT_DETAILS = value
                RaisePropertyChanged(PropertyName.TT_DETAILS)
            End If

        End Set
    End Property
    ''' <summary>
    ''' The property keeps no history. After a change only the new text is held, and the previous
    ''' text cannot be read back from this object.
    ''' </summary>
    Public Property TT_DEVICE As String Implements IRepository.TT_DEVICE
        Get
            Return _TT_DEVICE
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DEVICE, value, System.StringComparison.Ordinal) Then
                _TT_DEVICE = value
                RaisePropertyChanged(PropertyName.TT_DEVICE)
            End If

        End Set
    End Property
    Public Property TT_DEVICEHISTORY As String Implements IRepository.TT_DEVICEHISTORY
        Get
            Return _TT_DEVICEHISTORY
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DEVICEHISTORY, value, System.StringComparison.Ordinal) Then
                _TT_DEVICEHISTORY = value
                RaisePropertyChanged(PropertyName.TT_DEVICEHISTORY)
            End If

        End Set
    End Property
    Public Property TT_DISABLECARD As String Implements IRepository.TT_DISABLECARD
        Get
            Return _TT_DISABLECARD
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DISABLECARD, value, System.StringComparison.Ordinal) Then
                ' Notices follow the order of the assignments. Setting this text and then another
                ' raises this notice first, and its handlers finish before the second setter
                ' starts.
                _TT_DISABLECARD = value
                RaisePropertyChanged(PropertyName.TT_DISABLECARD)
            End If

        End Set
    End Property
    Public Property TT_DISABLED As String Implements IRepository.TT_DISABLED
        Get
            Return _TT_DISABLED
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DISABLED, value, System.StringComparison.Ordinal) Then
                _TT_DISABLED = value
                RaisePropertyChanged(PropertyName.TT_DISABLED)
            End If

        End Set
    End Property
    Public Property TT_DISCARDCHANGESANDEXIT As String Implements IRepository.TT_DISCARDCHANGESANDEXIT
        Get
            Return _TT_DISCARDCHANGESANDEXIT
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DISCARDCHANGESANDEXIT, value, System.StringComparison.Ordinal) Then
                _TT_DISCARDCHANGESANDEXIT = value
                RaisePropertyChanged(PropertyName.TT_DISCARDCHANGESANDEXIT)
            End If

        End Set
    End Property
    Public Property TT_DISCARDCHANGESANDRELOADORDER As String Implements IRepository.TT_DISCARDCHANGESANDRELOADORDER
        Get
            Return _TT_DISCARDCHANGESANDRELOADORDER
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DISCARDCHANGESANDRELOADORDER, value, System.StringComparison.Ordinal) Then
                ' Removing a character is as much a change as adding one. "Order" to "Orde"
                ' shortens the text by one and raises a notice.
                _TT_DISCARDCHANGESANDRELOADORDER = value
                RaisePropertyChanged(PropertyName.TT_DISCARDCHANGESANDRELOADORDER)
            End If

        End Set
    End Property
    Public Property TT_DISCARDCHANGESANDRETURNTOMAINSCREEN As String Implements IRepository.TT_DISCARDCHANGESANDRETURNTOMAINSCREEN
        Get
            Return _TT_DISCARDCHANGESANDRETURNTOMAINSCREEN
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DISCARDCHANGESANDRETURNTOMAINSCREEN, value, System.StringComparison.Ordinal) Then
                _TT_DISCARDCHANGESANDRETURNTOMAINSCREEN = value
                RaisePropertyChanged(PropertyName.TT_DISCARDCHANGESANDRETURNTOMAINSCREEN)
            End If

        End Set
    End Property
    Public Property TT_DISCARDCHANGESANDSTARTNEWORDER As String Implements IRepository.TT_DISCARDCHANGESANDSTARTNEWORDER
        Get
            Return _TT_DISCARDCHANGESANDSTARTNEWORDER
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DISCARDCHANGESANDSTARTNEWORDER, value, System.StringComparison.Ordinal) Then
                ' A soft hyphen is usually invisible yet still a character. A text containing one
                ' differs from the same text without it.
                _TT_DISCARDCHANGESANDSTARTNEWORDER = value
                RaisePropertyChanged(PropertyName.TT_DISCARDCHANGESANDSTARTNEWORDER)
            End If

        End Set
    End Property
    Public Property TT_DISCOUNT As String Implements IRepository.TT_DISCOUNT
        Get
            Return _TT_DISCOUNT
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DISCOUNT, value, System.StringComparison.Ordinal) Then
                _TT_DISCOUNT = value
                RaisePropertyChanged(PropertyName.TT_DISCOUNT)
            End If

        End Set
    End Property
    Public Property TT_DISCOUNTS As String Implements IRepository.TT_DISCOUNTS
        Get
            Return _TT_DISCOUNTS
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DISCOUNTS, value, System.StringComparison.Ordinal) Then
                ' A text that adds only a trailing period to the held value differs from it by one
                ' character. For example, "Discounts" to "Discounts." raises a notice.
                _TT_DISCOUNTS = value
                RaisePropertyChanged(PropertyName.TT_DISCOUNTS)
            End If

        End Set
    End Property
    Public Property TT_DISCOUNTSARERECALCULATEDFOREACHCUSTOMER As String Implements IRepository.TT_DISCOUNTSARERECALCULATEDFOREACHCUSTOMER
        Get
            Return _TT_DISCOUNTSARERECALCULATEDFOREACHCUSTOMER
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DISCOUNTSARERECALCULATEDFOREACHCUSTOMER, value, System.StringComparison.Ordinal) Then
                _TT_DISCOUNTSARERECALCULATEDFOREACHCUSTOMER = value
                RaisePropertyChanged(PropertyName.TT_DISCOUNTSARERECALCULATEDFOREACHCUSTOMER)
            End If

        End Set
    End Property
    Public Property TT_DISTANCE As String Implements IRepository.TT_DISTANCE
        Get
            Return _TT_DISTANCE
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DISTANCE, value, System.StringComparison.Ordinal) Then
                ' Embedded control characters are compared like any others. A text with a stray
                ' null or form-feed character inside compares unequal to the same text without it.
                _TT_DISTANCE = value
                RaisePropertyChanged(PropertyName.TT_DISTANCE)
            End If

        End Set
    End Property
    Public Property TT_DONOTPRINT As String Implements IRepository.TT_DONOTPRINT
        Get
            Return _TT_DONOTPRINT
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DONOTPRINT, value, System.StringComparison.Ordinal) Then
                _TT_DONOTPRINT = value
                RaisePropertyChanged(PropertyName.TT_DONOTPRINT)
            End If

        End Set
    End Property
    Public Property TT_DONOTRETURNTOINVENTORY As String Implements IRepository.TT_DONOTRETURNTOINVENTORY
        Get
            Return _TT_DONOTRETURNTOINVENTORY
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DONOTRETURNTOINVENTORY, value, System.StringComparison.Ordinal) Then
                ' Direction marks used in right-to-left text are characters as well. Adding or
                ' removing one raises a notice even though nothing visible changes.
                _TT_DONOTRETURNTOINVENTORY = value
                RaisePropertyChanged(PropertyName.TT_DONOTRETURNTOINVENTORY)
            End If

        End Set
    End Property
    Public Property TT_DOWNLOADINGACTIVEDEVICEINFORMATION As String Implements IRepository.TT_DOWNLOADINGACTIVEDEVICEINFORMATION
        Get
            Return _TT_DOWNLOADINGACTIVEDEVICEINFORMATION
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DOWNLOADINGACTIVEDEVICEINFORMATION, value, System.StringComparison.Ordinal) Then
                _TT_DOWNLOADINGACTIVEDEVICEINFORMATION = value
                RaisePropertyChanged(PropertyName.TT_DOWNLOADINGACTIVEDEVICEINFORMATION)
            End If

        End Set
    End Property
    Public Property TT_DOYOUWANTTOSHUTDOWNTHEAPP As String Implements IRepository.TT_DOYOUWANTTOSHUTDOWNTHEAPP
        Get
            Return _TT_DOYOUWANTTOSHUTDOWNTHEAPP
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DOYOUWANTTOSHUTDOWNTHEAPP, value, System.StringComparison.Ordinal) Then
                ' A question mark and a full-width question mark are different characters, so the
                ' same sentence ending in either one counts as a different text.
                _TT_DOYOUWANTTOSHUTDOWNTHEAPP = value
                RaisePropertyChanged(PropertyName.TT_DOYOUWANTTOSHUTDOWNTHEAPP)
            End If

        End Set
    End Property
    Public Property TT_DRAWER As String Implements IRepository.TT_DRAWER
        Get
            Return _TT_DRAWER
        End Get
        Set(value As String)
            If Not String.Equals(_TT_DRAWER, value, System.StringComparison.Ordinal) Then
                ' If the held text and the new text are both Nothing, nothing is written and no
                ' notice is raised. Clearing an already cleared text therefore has no effect.
                _TT_DRAWER = value
                RaisePropertyChanged(PropertyName.TT_DRAWER)
            End If

        End Set
    End Property
End Class
