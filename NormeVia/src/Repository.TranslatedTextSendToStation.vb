' Holds a run of read-write String properties on the partial Repository class, each backed by its
' own field and bound through its Implements clause to the IRepository member of the same name.
' Every setter follows one sequence: compare the incoming text ordinally with the stored field,
' return early when they match, store the new text, then pass a name constant from
' NormeViaStandard.PropertyNames to NotifyPropertyChanged. Getters only return their field, so all
' state sits in those per-property fields and no property here reads or writes another's.
' Assignments may therefore come in any order without one changing the outcome of another. The
' System.ComponentModel import brings INotifyPropertyChanged into scope for the Implements clause.
Imports System.ComponentModel

Partial Public Class Repository
    Implements INotifyPropertyChanged, IRepository

''' <summary>
''' Text for the send-message action. Like every property in this part, it implements the
''' IRepository member of the same name, so renaming it here means changing the interface too.
''' </summary>
Public Property TT_SENDMESSAGE() As String Implements IRepository.TT_SENDMESSAGE
Get
' The field is returned as is, with no default. Callers that concatenate, measure or compare this
' text must allow for Nothing until it has been set.
Return _TT_SENDMESSAGE
End Get
Set(value As String)
' Static String.Equals with Ordinal compares characters exactly. Casing counts, so "Send"
' replacing "send" raises a change, and the current culture plays no part. Two Nothing values
' compare equal, so clearing a text that was never set raises nothing. Nothing against an empty
' string does count as a change.
If String.Equals(_TT_SENDMESSAGE, value, StringComparison.Ordinal) Then Return
' The field is assigned before notifying, so a handler that reads the getter during the event
' already sees the new text. Swapping these two lines would hand listeners the previous value.
_TT_SENDMESSAGE = value
' Bindings match on the property name raised. This constant must therefore name this exact
' property, or bound screens keep showing the old text with no error reported.
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SENDMESSAGE)
End Set
End Property

''' <summary>
''' Follows the same compare, assign and notify order as TT_SENDMESSAGE. The rules noted there apply
''' to every setter below.
''' </summary>
Public Property TT_SENDOUT() As String Implements IRepository.TT_SENDOUT
Get
' Reading never calls NotifyPropertyChanged, so only an assignment that gets past the guard below
' produces a change event; any number of reads leaves listeners untouched.
Return _TT_SENDOUT
End Get
Set(value As String)
' Returning early on equal text means reapplying an unchanged set of texts raises no events, so
' bound screens are not refreshed for nothing.
If String.Equals(_TT_SENDOUT, value, StringComparison.Ordinal) Then Return
' Any string is stored as given, including empty or whitespace-only text. The only filtering here
' is the equality check above.
_TT_SENDOUT = value
' The name comes from a shared constant rather than from NameOf, so renaming this property leaves
' listeners receiving whatever text that constant holds until the constant is renamed too.
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SENDOUT)
End Set
End Property

''' <summary>
''' An assignment made through an IRepository reference runs this same setter, so the equality guard
''' and the notification apply whichever type the caller holds.
''' </summary>
Public Property TT_SENDRECEIPTTOMOBILEPHONE() As String Implements IRepository.TT_SENDRECEIPTTOMOBILEPHONE
Get
' Strings cannot be changed in place, so returning the stored reference lets no caller alter the
' text kept here; only the setter below can replace it.
Return _TT_SENDRECEIPTTOMOBILEPHONE
End Get
Set(value As String)
' A trailing space counts under Ordinal. With "Send" stored, assigning "Send " fails this check,
' so the field is replaced and one event is raised although both read alike.
If String.Equals(_TT_SENDRECEIPTTOMOBILEPHONE, value, StringComparison.Ordinal) Then Return
' Equal text never reaches this line, so a different string object carrying the same characters
' leaves the field holding the instance it already had.
_TT_SENDRECEIPTTOMOBILEPHONE = value
' This call comes last, so if it throws, the new text is already stored and a later read returns
' it even though listeners may not have been told.
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SENDRECEIPTTOMOBILEPHONE)
End Set
End Property

''' <summary>
''' Text is compared by UTF-16 code units. "é" written as U+00E9 and as "e" followed by U+0301 look
''' the same but compare unequal, so switching between the two forms raises a change.
''' </summary>
Public Property TT_SENDSMS() As String Implements IRepository.TT_SENDSMS
Get
Return _TT_SENDSMS
End Get
Set(value As String)
' The guard checks only the current value and keeps no history. With "A" stored, setting "B" and
' then "A" again raises two events, one for each step.
If String.Equals(_TT_SENDSMS, value, StringComparison.Ordinal) Then Return
_TT_SENDSMS = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SENDSMS)
End Set
End Property

''' <summary>
''' Clearing takes the same path. With "Prep" stored, assigning Nothing is unequal under Ordinal, so
''' the field becomes Nothing, one event is raised, and the getter then returns Nothing.
''' </summary>
Public Property TT_SENDTOPREP() As String Implements IRepository.TT_SENDTOPREP
Get
Return _TT_SENDTOPREP
End Get
Set(value As String)
' Because the field is updated before notifying, a listener that answers the event by assigning
' this property the text just stored returns here at once and raises no second event.
If String.Equals(_TT_SENDTOPREP, value, StringComparison.Ordinal) Then Return
_TT_SENDTOPREP = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SENDTOPREP)
End Set
End Property

''' <summary>
''' Each setter names its own field three times and its own PropertyNames constant once. If a setter
''' is copied without renaming all four, one property writes or announces another's text.
''' </summary>
Public Property TT_SERIALNUMBER() As String Implements IRepository.TT_SERIALNUMBER
Get
' Self-assignment, such as setting TT_SERIALNUMBER to its own current value, hands this field
' straight back to the setter, where the guard finds equal text and raises nothing.
Return _TT_SERIALNUMBER
End Get
Set(value As String)
If String.Equals(_TT_SERIALNUMBER, value, StringComparison.Ordinal) Then Return
_TT_SERIALNUMBER = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SERIALNUMBER)
End Set
End Property

''' <summary>
''' No length limit is applied in either accessor, so text of any length is stored and compared in
''' full; two long texts differing only in their last character still count as a change.
''' </summary>
Public Property TT_SERIALNUMBERLOOKUP() As String Implements IRepository.TT_SERIALNUMBERLOOKUP
Get
Return _TT_SERIALNUMBERLOOKUP
End Get
Set(value As String)
' Invisible characters count as well. "Lookup" and "Lookup" followed by U+200B differ by one code
' unit, so the second assignment passes this check and raises an event.
If String.Equals(_TT_SERIALNUMBERLOOKUP, value, StringComparison.Ordinal) Then Return
_TT_SERIALNUMBERLOOKUP = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SERIALNUMBERLOOKUP)
End Set
End Property

''' <summary>
''' No accessor here reads another property, so TT_SERVER, TT_SERVERBANK and their neighbours can be
''' assigned in any order, and their events follow the order of the assignments.
''' </summary>
Public Property TT_SERVER() As String Implements IRepository.TT_SERVER
Get
Return _TT_SERVER
End Get
Set(value As String)
If String.Equals(_TT_SERVER, value, StringComparison.Ordinal) Then Return
_TT_SERVER = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SERVER)
End Set
End Property

''' <summary>
''' The getter has no fallback to a related property such as TT_SERVER; each getter returns only its
''' own field, whatever the others hold.
''' </summary>
Public Property TT_SERVERBANK() As String Implements IRepository.TT_SERVERBANK
Get
Return _TT_SERVERBANK
End Get
Set(value As String)
If String.Equals(_TT_SERVERBANK, value, StringComparison.Ordinal) Then Return
_TT_SERVERBANK = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SERVERBANK)
End Set
End Property

Public Property TT_SERVERLIABILITIES() As String Implements IRepository.TT_SERVERLIABILITIES
Get
Return _TT_SERVERLIABILITIES
End Get
Set(value As String)
' A non-breaking space (U+00A0) is a different code unit from an ordinary space (U+0020), so two
' texts that differ only in that character compare unequal and raise a change.
If String.Equals(_TT_SERVERLIABILITIES, value, StringComparison.Ordinal) Then Return
_TT_SERVERLIABILITIES = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SERVERLIABILITIES)
End Set
End Property

Public Property TT_SERVERSALESREPORT() As String Implements IRepository.TT_SERVERSALESREPORT
Get
Return _TT_SERVERSALESREPORT
End Get
Set(value As String)
If String.Equals(_TT_SERVERSALESREPORT, value, StringComparison.Ordinal) Then Return
_TT_SERVERSALESREPORT = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SERVERSALESREPORT)
End Set
End Property

''' <summary>
''' The value is held and compared as characters, never parsed. Two strings for the same time
''' written in different formats, such as with and without seconds, compare unequal and raise a
''' change.
''' </summary>
Public Property TT_SETORDERSTARTTIME() As String Implements IRepository.TT_SETORDERSTARTTIME
Get
Return _TT_SETORDERSTARTTIME
End Get
Set(value As String)
If String.Equals(_TT_SETORDERSTARTTIME, value, StringComparison.Ordinal) Then Return
_TT_SETORDERSTARTTIME = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SETORDERSTARTTIME)
End Set
End Property

Public Property TT_SETRESERVATIONDATE() As String Implements IRepository.TT_SETRESERVATIONDATE
Get
Return _TT_SETRESERVATIONDATE
End Get
Set(value As String)
' No parsing or validation happens before the store, so the setter accepts any text here, whether
' or not other code can later interpret it.
If String.Equals(_TT_SETRESERVATIONDATE, value, StringComparison.Ordinal) Then Return
_TT_SETRESERVATIONDATE = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SETRESERVATIONDATE)
End Set
End Property

''' <summary>
''' The setter is public and the guard is its only check, so any code holding this object or an
''' IRepository reference can replace the text and trigger the notification.
''' </summary>
Public Property TT_SETTINGS() As String Implements IRepository.TT_SETTINGS
Get
Return _TT_SETTINGS
End Get
Set(value As String)
If String.Equals(_TT_SETTINGS, value, StringComparison.Ordinal) Then Return
_TT_SETTINGS = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SETTINGS)
End Set
End Property

''' <summary>
''' The guard only compares this property's own field. Setting TT_SETTLE therefore never raises a
''' change for TT_SETTLED or TT_SETTLEORDER, even though their names share a prefix.
''' </summary>
Public Property TT_SETTLE() As String Implements IRepository.TT_SETTLE
Get
Return _TT_SETTLE
End Get
Set(value As String)
If String.Equals(_TT_SETTLE, value, StringComparison.Ordinal) Then Return
_TT_SETTLE = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SETTLE)
End Set
End Property

''' <summary>
''' The value is a String, not a Boolean. Ordinal comparison treats "True" and "true" as different,
''' so moving between them raises a change and stores the new casing.
''' </summary>
Public Property TT_SETTLEBUTTONVISIBLE() As String Implements IRepository.TT_SETTLEBUTTONVISIBLE
Get
Return _TT_SETTLEBUTTONVISIBLE
End Get
Set(value As String)
' Nothing converts the text to a Boolean here, so values such as "Yes", "1" or an empty string are
' stored exactly as given and left to readers of the getter.
If String.Equals(_TT_SETTLEBUTTONVISIBLE, value, StringComparison.Ordinal) Then Return
_TT_SETTLEBUTTONVISIBLE = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SETTLEBUTTONVISIBLE)
End Set
End Property

Public Property TT_SETTLECASH() As String Implements IRepository.TT_SETTLECASH
Get
Return _TT_SETTLECASH
End Get
Set(value As String)
If String.Equals(_TT_SETTLECASH, value, StringComparison.Ordinal) Then Return
_TT_SETTLECASH = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SETTLECASH)
End Set
End Property

Public Property TT_SETTLECREDIT() As String Implements IRepository.TT_SETTLECREDIT
Get
Return _TT_SETTLECREDIT
End Get
Set(value As String)
' Width variants differ too: the full-width "Ａ" (U+FF21) and the ordinary "A" are separate code
' units, so exchanging them raises a change, which a width-insensitive comparison would not.
If String.Equals(_TT_SETTLECREDIT, value, StringComparison.Ordinal) Then Return
_TT_SETTLECREDIT = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SETTLECREDIT)
End Set
End Property

Public Property TT_SETTLED() As String Implements IRepository.TT_SETTLED
Get
Return _TT_SETTLED
End Get
Set(value As String)
If String.Equals(_TT_SETTLED, value, StringComparison.Ordinal) Then Return
_TT_SETTLED = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SETTLED)
End Set
End Property

''' <summary>
''' The value is text, not a number. "5" and "05" compare unequal under Ordinal, so replacing one
''' with the other raises an event even though both denote the same number.
''' </summary>
Public Property TT_SETTLEDORDERSCOUNT() As String Implements IRepository.TT_SETTLEDORDERSCOUNT
Get
Return _TT_SETTLEDORDERSCOUNT
End Get
Set(value As String)
If String.Equals(_TT_SETTLEDORDERSCOUNT, value, StringComparison.Ordinal) Then Return
_TT_SETTLEDORDERSCOUNT = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SETTLEDORDERSCOUNT)
End Set
End Property

''' <summary>
''' Held as text as well: "10.5" against "10.50", or "1000" against "1,000", compare unequal, so a
''' change of formatting alone counts as a change.
''' </summary>
Public Property TT_SETTLEDORDERSTOTAL() As String Implements IRepository.TT_SETTLEDORDERSTOTAL
Get
Return _TT_SETTLEDORDERSTOTAL
End Get
Set(value As String)
If String.Equals(_TT_SETTLEDORDERSTOTAL, value, StringComparison.Ordinal) Then Return
_TT_SETTLEDORDERSTOTAL = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SETTLEDORDERSTOTAL)
End Set
End Property

Public Property TT_SETTLEORDER() As String Implements IRepository.TT_SETTLEORDER
Get
Return _TT_SETTLEORDER
End Get
Set(value As String)
If String.Equals(_TT_SETTLEORDER, value, StringComparison.Ordinal) Then Return
_TT_SETTLEORDER = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SETTLEORDER)
End Set
End Property

Public Property TT_SETTLEORDERCONFIRMATION() As String Implements IRepository.TT_SETTLEORDERCONFIRMATION
Get
Return _TT_SETTLEORDERCONFIRMATION
End Get
Set(value As String)
' A value made of the same characters, whether a literal or built at run time by concatenation,
' compares equal here, since Ordinal looks at content rather than at object identity.
If String.Equals(_TT_SETTLEORDERCONFIRMATION, value, StringComparison.Ordinal) Then Return
_TT_SETTLEORDERCONFIRMATION = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SETTLEORDERCONFIRMATION)
End Set
End Property

Public Property TT_SETTLEORDERCONFIRMATIONMESSAGE() As String Implements IRepository.TT_SETTLEORDERCONFIRMATIONMESSAGE
Get
Return _TT_SETTLEORDERCONFIRMATIONMESSAGE
End Get
Set(value As String)
' Line endings count. Text joined with vbCrLf and the same text joined with vbLf differ by one
' code unit per break, so reloading it with other line breaks raises a change.
If String.Equals(_TT_SETTLEORDERCONFIRMATIONMESSAGE, value, StringComparison.Ordinal) Then Return
_TT_SETTLEORDERCONFIRMATIONMESSAGE = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SETTLEORDERCONFIRMATIONMESSAGE)
End Set
End Property

Public Property TT_SETTLEVOIDORTRANSFER() As String Implements IRepository.TT_SETTLEVOIDORTRANSFER
Get
Return _TT_SETTLEVOIDORTRANSFER
End Get
Set(value As String)
If String.Equals(_TT_SETTLEVOIDORTRANSFER, value, StringComparison.Ordinal) Then Return
_TT_SETTLEVOIDORTRANSFER = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SETTLEVOIDORTRANSFER)
End Set
End Property

Public Property TT_SHORTCUTS() As String Implements IRepository.TT_SHORTCUTS
Get
Return _TT_SHORTCUTS
End Get
Set(value As String)
If String.Equals(_TT_SHORTCUTS, value, StringComparison.Ordinal) Then Return
_TT_SHORTCUTS = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SHORTCUTS)
End Set
End Property

Public Property TT_SHOWALL() As String Implements IRepository.TT_SHOWALL
Get
Return _TT_SHOWALL
End Get
Set(value As String)
If String.Equals(_TT_SHOWALL, value, StringComparison.Ordinal) Then Return
_TT_SHOWALL = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SHOWALL)
End Set
End Property

Public Property TT_SHOWEDITCONTROLS() As String Implements IRepository.TT_SHOWEDITCONTROLS
Get
Return _TT_SHOWEDITCONTROLS
End Get
Set(value As String)
If String.Equals(_TT_SHOWEDITCONTROLS, value, StringComparison.Ordinal) Then Return
_TT_SHOWEDITCONTROLS = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SHOWEDITCONTROLS)
End Set
End Property

Public Property TT_SHOWGRID() As String Implements IRepository.TT_SHOWGRID
Get
Return _TT_SHOWGRID
End Get
Set(value As String)
If String.Equals(_TT_SHOWGRID, value, StringComparison.Ordinal) Then Return
_TT_SHOWGRID = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SHOWGRID)
End Set
End Property

Public Property TT_SHOWMODIFIERS() As String Implements IRepository.TT_SHOWMODIFIERS
Get
Return _TT_SHOWMODIFIERS
End Get
Set(value As String)
If String.Equals(_TT_SHOWMODIFIERS, value, StringComparison.Ordinal) Then Return
_TT_SHOWMODIFIERS = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SHOWMODIFIERS)
End Set
End Property

Public Property TT_SHOWNAME() As String Implements IRepository.TT_SHOWNAME
Get
Return _TT_SHOWNAME
End Get
Set(value As String)
If String.Equals(_TT_SHOWNAME, value, StringComparison.Ordinal) Then Return
_TT_SHOWNAME = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SHOWNAME)
End Set
End Property

Public Property TT_SHUTDOWN() As String Implements IRepository.TT_SHUTDOWN
Get
Return _TT_SHUTDOWN
End Get
Set(value As String)
If String.Equals(_TT_SHUTDOWN, value, StringComparison.Ordinal) Then Return
_TT_SHUTDOWN = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SHUTDOWN)
End Set
End Property

Public Property TT_SHUTDOWNCONFIRMATION() As String Implements IRepository.TT_SHUTDOWNCONFIRMATION
Get
Return _TT_SHUTDOWNCONFIRMATION
End Get
Set(value As String)
If String.Equals(_TT_SHUTDOWNCONFIRMATION, value, StringComparison.Ordinal) Then Return
_TT_SHUTDOWNCONFIRMATION = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SHUTDOWNCONFIRMATION)
End Set
End Property

Public Property TT_SHUTDOWNPOS() As String Implements IRepository.TT_SHUTDOWNPOS
Get
Return _TT_SHUTDOWNPOS
End Get
Set(value As String)
If String.Equals(_TT_SHUTDOWNPOS, value, StringComparison.Ordinal) Then Return
_TT_SHUTDOWNPOS = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SHUTDOWNPOS)
End Set
End Property

Public Property TT_SHUTDOWNWINDOWS() As String Implements IRepository.TT_SHUTDOWNWINDOWS
Get
Return _TT_SHUTDOWNWINDOWS
End Get
Set(value As String)
If String.Equals(_TT_SHUTDOWNWINDOWS, value, StringComparison.Ordinal) Then Return
_TT_SHUTDOWNWINDOWS = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SHUTDOWNWINDOWS)
End Set
End Property

Public Property TT_SIGNATURE() As String Implements IRepository.TT_SIGNATURE
Get
Return _TT_SIGNATURE
End Get
Set(value As String)
If String.Equals(_TT_SIGNATURE, value, StringComparison.Ordinal) Then Return
_TT_SIGNATURE = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SIGNATURE)
End Set
End Property

''' <summary>
''' Like the rest, this holds a String; the accessor neither reads nor checks whatever the text may
''' refer to, so an empty or unmatched value is stored without error.
''' </summary>
Public Property TT_SIGNATUREIMAGE() As String Implements IRepository.TT_SIGNATUREIMAGE
Get
Return _TT_SIGNATUREIMAGE
End Get
Set(value As String)
If String.Equals(_TT_SIGNATUREIMAGE, value, StringComparison.Ordinal) Then Return
_TT_SIGNATUREIMAGE = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SIGNATUREIMAGE)
End Set
End Property

Public Property TT_SIGNATURESLIP() As String Implements IRepository.TT_SIGNATURESLIP
Get
Return _TT_SIGNATURESLIP
End Get
Set(value As String)
If String.Equals(_TT_SIGNATURESLIP, value, StringComparison.Ordinal) Then Return
_TT_SIGNATURESLIP = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SIGNATURESLIP)
End Set
End Property

Public Property TT_SIGNUP() As String Implements IRepository.TT_SIGNUP
Get
Return _TT_SIGNUP
End Get
Set(value As String)
If String.Equals(_TT_SIGNUP, value, StringComparison.Ordinal) Then Return
_TT_SIGNUP = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SIGNUP)
End Set
End Property

Public Property TT_SMS() As String Implements IRepository.TT_SMS
Get
Return _TT_SMS
End Get
Set(value As String)
If String.Equals(_TT_SMS, value, StringComparison.Ordinal) Then Return
_TT_SMS = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SMS)
End Set
End Property

Public Property TT_SOLDBY() As String Implements IRepository.TT_SOLDBY
Get
Return _TT_SOLDBY
End Get
Set(value As String)
If String.Equals(_TT_SOLDBY, value, StringComparison.Ordinal) Then Return
_TT_SOLDBY = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SOLDBY)
End Set
End Property

Public Property TT_SORT() As String Implements IRepository.TT_SORT
Get
Return _TT_SORT
End Get
Set(value As String)
If String.Equals(_TT_SORT, value, StringComparison.Ordinal) Then Return
_TT_SORT = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SORT)
End Set
End Property

''' <summary>
''' A sign written differently counts: "-5" with an ASCII hyphen and "−5" with U+2212 are different
''' code units, so the swap raises a change.
''' </summary>
Public Property TT_SPECIALPRICE() As String Implements IRepository.TT_SPECIALPRICE
Get
Return _TT_SPECIALPRICE
End Get
Set(value As String)
If String.Equals(_TT_SPECIALPRICE, value, StringComparison.Ordinal) Then Return
_TT_SPECIALPRICE = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SPECIALPRICE)
End Set
End Property

Public Property TT_SPLIT() As String Implements IRepository.TT_SPLIT
Get
Return _TT_SPLIT
End Get
Set(value As String)
If String.Equals(_TT_SPLIT, value, StringComparison.Ordinal) Then Return
_TT_SPLIT = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SPLIT)
End Set
End Property

''' <summary>
''' Each property owns a separate field, so TT_SPLIT, TT_SPLITBYGUEST and TT_SPLITEVEN may all hold
''' "Split" at once, and assigning that text to each raises one event per property.
''' </summary>
Public Property TT_SPLITBYGUEST() As String Implements IRepository.TT_SPLITBYGUEST
Get
Return _TT_SPLITBYGUEST
End Get
Set(value As String)
If String.Equals(_TT_SPLITBYGUEST, value, StringComparison.Ordinal) Then Return
_TT_SPLITBYGUEST = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SPLITBYGUEST)
End Set
End Property

Public Property TT_SPLITBYITEM() As String Implements IRepository.TT_SPLITBYITEM
Get
Return _TT_SPLITBYITEM
End Get
Set(value As String)
If String.Equals(_TT_SPLITBYITEM, value, StringComparison.Ordinal) Then Return
_TT_SPLITBYITEM = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SPLITBYITEM)
End Set
End Property

Public Property TT_SPLITEVEN() As String Implements IRepository.TT_SPLITEVEN
Get
Return _TT_SPLITEVEN
End Get
Set(value As String)
If String.Equals(_TT_SPLITEVEN, value, StringComparison.Ordinal) Then Return
_TT_SPLITEVEN = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SPLITEVEN)
End Set
End Property

Public Property TT_SPLITORDERBYGUESTCONFIRMATION() As String Implements IRepository.TT_SPLITORDERBYGUESTCONFIRMATION
Get
Return _TT_SPLITORDERBYGUESTCONFIRMATION
End Get
Set(value As String)
If String.Equals(_TT_SPLITORDERBYGUESTCONFIRMATION, value, StringComparison.Ordinal) Then Return
_TT_SPLITORDERBYGUESTCONFIRMATION = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SPLITORDERBYGUESTCONFIRMATION)
End Set
End Property

Public Property TT_SPLITORDERBYITEM() As String Implements IRepository.TT_SPLITORDERBYITEM
Get
Return _TT_SPLITORDERBYITEM
End Get
Set(value As String)
If String.Equals(_TT_SPLITORDERBYITEM, value, StringComparison.Ordinal) Then Return
_TT_SPLITORDERBYITEM = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_SPLITORDERBYITEM)
End Set
End Property

''' <summary>
''' Held as text: "0" and "0.00" compare unequal, so the guard treats a reformatted zero as new
''' text; numeric meaning plays no part in the check.
''' </summary>
Public Property TT_STARTAMOUNT() As String Implements IRepository.TT_STARTAMOUNT
Get
Return _TT_STARTAMOUNT
End Get
Set(value As String)
If String.Equals(_TT_STARTAMOUNT, value, StringComparison.Ordinal) Then Return
_TT_STARTAMOUNT = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_STARTAMOUNT)
End Set
End Property

Public Property TT_STARTAUTOMATICALLYWITHWINDOWS() As String Implements IRepository.TT_STARTAUTOMATICALLYWITHWINDOWS
Get
Return _TT_STARTAUTOMATICALLYWITHWINDOWS
End Get
Set(value As String)
If String.Equals(_TT_STARTAUTOMATICALLYWITHWINDOWS, value, StringComparison.Ordinal) Then Return
_TT_STARTAUTOMATICALLYWITHWINDOWS = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_STARTAUTOMATICALLYWITHWINDOWS)
End Set
End Property

Public Property TT_STARTDATE() As String Implements IRepository.TT_STARTDATE
Get
Return _TT_STARTDATE
End Get
Set(value As String)
If String.Equals(_TT_STARTDATE, value, StringComparison.Ordinal) Then Return
_TT_STARTDATE = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_STARTDATE)
End Set
End Property

Public Property TT_STARTED() As String Implements IRepository.TT_STARTED
Get
Return _TT_STARTED
End Get
Set(value As String)
If String.Equals(_TT_STARTED, value, StringComparison.Ordinal) Then Return
_TT_STARTED = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_STARTED)
End Set
End Property

Public Property TT_STARTEDBY() As String Implements IRepository.TT_STARTEDBY
Get
Return _TT_STARTEDBY
End Get
Set(value As String)
If String.Equals(_TT_STARTEDBY, value, StringComparison.Ordinal) Then Return
_TT_STARTEDBY = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_STARTEDBY)
End Set
End Property

Public Property TT_STARTNEW() As String Implements IRepository.TT_STARTNEW
Get
Return _TT_STARTNEW
End Get
Set(value As String)
If String.Equals(_TT_STARTNEW, value, StringComparison.Ordinal) Then Return
_TT_STARTNEW = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_STARTNEW)
End Set
End Property

Public Property TT_STARTNEWBARTAB() As String Implements IRepository.TT_STARTNEWBARTAB
Get
Return _TT_STARTNEWBARTAB
End Get
Set(value As String)
If String.Equals(_TT_STARTNEWBARTAB, value, StringComparison.Ordinal) Then Return
_TT_STARTNEWBARTAB = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_STARTNEWBARTAB)
End Set
End Property

Public Property TT_STARTNEWORDER() As String Implements IRepository.TT_STARTNEWORDER
Get
Return _TT_STARTNEWORDER
End Get
Set(value As String)
If String.Equals(_TT_STARTNEWORDER, value, StringComparison.Ordinal) Then Return
_TT_STARTNEWORDER = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_STARTNEWORDER)
End Set
End Property

''' <summary>
''' When several properties are set in a row and a later setter throws, the earlier ones keep their
''' new text, since each setter stores and notifies on its own.
''' </summary>
Public Property TT_STARTNOW() As String Implements IRepository.TT_STARTNOW
Get
Return _TT_STARTNOW
End Get
Set(value As String)
If String.Equals(_TT_STARTNOW, value, StringComparison.Ordinal) Then Return
_TT_STARTNOW = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_STARTNOW)
End Set
End Property

Public Property TT_STARTOVER() As String Implements IRepository.TT_STARTOVER
Get
Return _TT_STARTOVER
End Get
Set(value As String)
If String.Equals(_TT_STARTOVER, value, StringComparison.Ordinal) Then Return
_TT_STARTOVER = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_STARTOVER)
End Set
End Property

Public Property TT_STARTTAB() As String Implements IRepository.TT_STARTTAB
Get
Return _TT_STARTTAB
End Get
Set(value As String)
If String.Equals(_TT_STARTTAB, value, StringComparison.Ordinal) Then Return
_TT_STARTTAB = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_STARTTAB)
End Set
End Property

Public Property TT_STARTTIME() As String Implements IRepository.TT_STARTTIME
Get
Return _TT_STARTTIME
End Get
Set(value As String)
If String.Equals(_TT_STARTTIME, value, StringComparison.Ordinal) Then Return
_TT_STARTTIME = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_STARTTIME)
End Set
End Property

Public Property TT_STAT() As String Implements IRepository.TT_STAT
Get
Return _TT_STAT
End Get
Set(value As String)
If String.Equals(_TT_STAT, value, StringComparison.Ordinal) Then Return
_TT_STAT = value
' Each setter passes only its own constant, so an assignment here names TT_STAT alone and no other
' property is announced alongside it.
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_STAT)
End Set
End Property

''' <summary>
''' Getter and setter both work on _TT_STATIONID directly with no cache in between, so a read right
''' after a successful set returns exactly the string passed in.
''' </summary>
Public Property TT_STATIONID() As String Implements IRepository.TT_STATIONID
Get
Return _TT_STATIONID
End Get
Set(value As String)
' Each changed assignment raises exactly one notification and nothing is batched. For example,
' assigning 63 changed texts raises 63 separate events.
If String.Equals(_TT_STATIONID, value, StringComparison.Ordinal) Then Return
_TT_STATIONID = value
NotifyPropertyChanged(NormeViaStandard.PropertyNames.TT_STATIONID)
End Set
End Property

End Class
