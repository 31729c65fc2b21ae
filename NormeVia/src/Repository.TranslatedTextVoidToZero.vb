' Holds a block of translated display strings for the repository and the id of the language they
' belong to, each exposed through IRepository and backed by its own field. Every setter compares
' the incoming value with the stored one. It writes the field and raises PropertyChanged only when
' the two differ, so bound views refresh on real changes and repeated assignments of the same text
' stay silent. All change notices go through OnPropertyChanged, which raises the interface's
' PropertyChanged event, and several private wrappers route to it as well. The file also loads
' label printer settings, awaiting each stored value in turn and publishing the built object only
' after every read succeeds.
Imports System.ComponentModel
Imports System.Threading.Tasks
Imports LormeTia
Imports Microsoft.AppCenter
Imports Microsoft.AppCenter.Analytics
Imports SettingsHelpers
Imports Xamarin.Essentials

Partial Public Class Repository

    Implements INotifyPropertyChanged, IRepository

#Region "Translations"

    ''' <summary>
    ''' Each string property in this region has the same shape: the getter hands back the backing
    ''' field untouched, and the setter guards, stores, then notifies. Because it implements
    ''' IRepository.TT_VOID, code holding only the interface reads and writes this same field and
    ''' triggers the same notice.
    ''' </summary>
    Public Property TT_VOID As String Implements IRepository.TT_VOID
        Get
            Return _TT_VOID
        End Get
        Set(value As String)
            ' The shared String.Equals with Ordinal compares UTF-16 code units exactly, ignoring
            ' culture and keeping case. If the field holds "Void", assigning "void" compares
            ' unequal, so the value is stored and a notice is raised. Two Nothing values count as
            ' equal, but Nothing and "" do not, so replacing Nothing with an empty string still
            ' raises a notice.
            If String.Equals(_TT_VOID, value, StringComparison.Ordinal) Then
                ' The early exit skips both the write and the event, so assigning identical text
                ' any number of times raises nothing.
                Return
            End If
            _TT_VOID = value
            ' The field is written before the event is raised, so a handler that reads TT_VOID
            ' back inside its callback already sees the new text.
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_VOID)))
        End Set
    End Property

    ''' <summary>
    ''' NameOf turns this long identifier into the event's property name at compile time, so
    ''' renaming the property keeps the notice and the binding path in step.
    ''' </summary>
    Public Property TT_VOIDASALEVERIFYACCESSIFWISHRUNSALEAGAIN As String Implements IRepository.TT_VOIDASALEVERIFYACCESSIFWISHRUNSALEAGAIN
        Get
            Return _TT_VOIDASALEVERIFYACCESSIFWISHRUNSALEAGAIN
        End Get
        Set(value As String)
            ' This is the same ordinal guard as in every setter here. Text that differs only in
            ' Unicode normalisation, such as a precomposed accented letter and the same letter
            ' built from two code points, counts as a change.
            If String.Equals(_TT_VOIDASALEVERIFYACCESSIFWISHRUNSALEAGAIN, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_VOIDASALEVERIFYACCESSIFWISHRUNSALEAGAIN = value
            ' Handlers run synchronously inside this call. If one throws, the exception reaches
            ' whoever assigned the property, and by then the field already holds the new value.
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_VOIDASALEVERIFYACCESSIFWISHRUNSALEAGAIN)))
        End Set
    End Property

    Public Property TT_VOIDDEPOSITCONFIRMATION As String Implements IRepository.TT_VOIDDEPOSITCONFIRMATION
        Get
            Return _TT_VOIDDEPOSITCONFIRMATION
        End Get
        Set(value As String)
            ' Assigning Nothing while the field already holds Nothing returns here. Assigning
            ' Nothing over any text goes on and clears it.
            If String.Equals(_TT_VOIDDEPOSITCONFIRMATION, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_VOIDDEPOSITCONFIRMATION = value
            ' Listeners get a new PropertyChangedEventArgs on each change, carrying only the
            ' property name and not the old or new value, so a handler must read the property to
            ' learn the text.
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_VOIDDEPOSITCONFIRMATION)))
        End Set
    End Property

    Public Property TT_VOIDINGDEPOSITINCREASECASHANDLIABILITY As String Implements IRepository.TT_VOIDINGDEPOSITINCREASECASHANDLIABILITY
        Get
            Return _TT_VOIDINGDEPOSITINCREASECASHANDLIABILITY
        End Get
        Set(value As String)
            ' The comparison is the only gate on the write. The setter does no trimming, no length
            ' check and no null substitution, so whatever string passes the inequality test is
            ' stored exactly as given.
            If String.Equals(_TT_VOIDINGDEPOSITINCREASECASHANDLIABILITY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_VOIDINGDEPOSITINCREASECASHANDLIABILITY = value
            ' The name passed here must match the property's own name for a binding to refresh.
            ' Using NameOf rather than a literal keeps that true.
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_VOIDINGDEPOSITINCREASECASHANDLIABILITY)))
        End Set
    End Property

    Public Property TT_VOIDORDER As String Implements IRepository.TT_VOIDORDER
        Get
            Return _TT_VOIDORDER
        End Get
        Set(value As String)
            ' For example, loading the same language twice leaves TT_VOIDORDER unchanged on the
            ' second pass, and no refresh is triggered for it.
            If String.Equals(_TT_VOIDORDER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_VOIDORDER = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_VOIDORDER)))
        End Set
    End Property

    Public Property TT_VOIDS As String Implements IRepository.TT_VOIDS
        Get
            Return _TT_VOIDS
        End Get
        Set(value As String)
            If String.Equals(_TT_VOIDS, value, StringComparison.Ordinal) Then
                Return
            End If
            ' The backing field is the only storage for this text. Nothing in this file caches or
            ' copies it elsewhere, so the getter always reflects the last accepted assignment.
            _TT_VOIDS = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_VOIDS)))
        End Set
    End Property

    Public Property TT_VOIDSCOUNT As String Implements IRepository.TT_VOIDSCOUNT
        Get
            Return _TT_VOIDSCOUNT
        End Get
        Set(value As String)
            ' Although this property and TT_VOIDSTOTAL carry numeric-sounding names, both are
            ' strings here and are compared as text, so "1" and "01" count as different values.
            If String.Equals(_TT_VOIDSCOUNT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_VOIDSCOUNT = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_VOIDSCOUNT)))
        End Set
    End Property

    Public Property TT_VOIDSTOTAL As String Implements IRepository.TT_VOIDSTOTAL
        Get
            Return _TT_VOIDSTOTAL
        End Get
        Set(value As String)
            If String.Equals(_TT_VOIDSTOTAL, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_VOIDSTOTAL = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_VOIDSTOTAL)))
        End Set
    End Property

    Public Property TT_VOIDTRANSACTION As String Implements IRepository.TT_VOIDTRANSACTION
        Get
            Return _TT_VOIDTRANSACTION
        End Get
        Set(value As String)
            If String.Equals(_TT_VOIDTRANSACTION, value, StringComparison.Ordinal) Then
                Return
            End If
            ' Assignment and notice are two separate steps with no locking around them. Two
            ' threads setting this property at once could each pass the guard and raise a notice.
            _TT_VOIDTRANSACTION = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_VOIDTRANSACTION)))
        End Set
    End Property

    Public Property TT_VOIDTRANSACTIONCONFIRMATION As String Implements IRepository.TT_VOIDTRANSACTIONCONFIRMATION
        Get
            Return _TT_VOIDTRANSACTIONCONFIRMATION
        End Get
        Set(value As String)
            If String.Equals(_TT_VOIDTRANSACTIONCONFIRMATION, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_VOIDTRANSACTIONCONFIRMATION = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_VOIDTRANSACTIONCONFIRMATION)))
        End Set
    End Property

    Public Property TT_WAITINGFORDEVICE As String Implements IRepository.TT_WAITINGFORDEVICE
        Get
            Return _TT_WAITINGFORDEVICE
        End Get
        Set(value As String)
            ' The getter never computes or falls back to anything; until a value is assigned it
            ' returns whatever the backing field holds.
            If String.Equals(_TT_WAITINGFORDEVICE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WAITINGFORDEVICE = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WAITINGFORDEVICE)))
        End Set
    End Property

    Public Property TT_WAITINGFORSERVICE As String Implements IRepository.TT_WAITINGFORSERVICE
        Get
            Return _TT_WAITINGFORSERVICE
        End Get
        Set(value As String)
            If String.Equals(_TT_WAITINGFORSERVICE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WAITINGFORSERVICE = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WAITINGFORSERVICE)))
        End Set
    End Property

    Public Property TT_WAITINGLIST As String Implements IRepository.TT_WAITINGLIST
        Get
            Return _TT_WAITINGLIST
        End Get
        Set(value As String)
            If String.Equals(_TT_WAITINGLIST, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WAITINGLIST = value
            ' The order here is guard, write, notify, and it matters: notifying before the write
            ' would let handlers read the old text.
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WAITINGLIST)))
        End Set
    End Property

    Public Property TT_WAITTIME As String Implements IRepository.TT_WAITTIME
        Get
            Return _TT_WAITTIME
        End Get
        Set(value As String)
            If String.Equals(_TT_WAITTIME, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WAITTIME = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WAITTIME)))
        End Set
    End Property

    Public Property TT_WALKEDOUT As String Implements IRepository.TT_WALKEDOUT
        Get
            Return _TT_WALKEDOUT
        End Get
        Set(value As String)
            If String.Equals(_TT_WALKEDOUT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WALKEDOUT = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WALKEDOUT)))
        End Set
    End Property

    Public Property TT_WARNING As String Implements IRepository.TT_WARNING
        Get
            Return _TT_WARNING
        End Get
        Set(value As String)
            If String.Equals(_TT_WARNING, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WARNING = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WARNING)))
        End Set
    End Property

    Public Property TT_WARNINGTHISBARTABISPREAUTHORIZED As String Implements IRepository.TT_WARNINGTHISBARTABISPREAUTHORIZED
        Get
            Return _TT_WARNINGTHISBARTABISPREAUTHORIZED
        End Get
        Set(value As String)
            If String.Equals(_TT_WARNINGTHISBARTABISPREAUTHORIZED, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WARNINGTHISBARTABISPREAUTHORIZED = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WARNINGTHISBARTABISPREAUTHORIZED)))
        End Set
    End Property

    ''' <summary>
    ''' The six numbered description properties are independent. Changing one raises a notice only
    ''' under its own name, never for its siblings.
    ''' </summary>
    Public Property TT_WEATHERIMAGEDESCRIPTION1 As String Implements IRepository.TT_WEATHERIMAGEDESCRIPTION1
        Get
            Return _TT_WEATHERIMAGEDESCRIPTION1
        End Get
        Set(value As String)
            If String.Equals(_TT_WEATHERIMAGEDESCRIPTION1, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WEATHERIMAGEDESCRIPTION1 = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WEATHERIMAGEDESCRIPTION1)))
        End Set
    End Property

    Public Property TT_WEATHERIMAGEDESCRIPTION2 As String Implements IRepository.TT_WEATHERIMAGEDESCRIPTION2
        Get
            Return _TT_WEATHERIMAGEDESCRIPTION2
        End Get
        Set(value As String)
            If String.Equals(_TT_WEATHERIMAGEDESCRIPTION2, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WEATHERIMAGEDESCRIPTION2 = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WEATHERIMAGEDESCRIPTION2)))
        End Set
    End Property

    Public Property TT_WEATHERIMAGEDESCRIPTION3 As String Implements IRepository.TT_WEATHERIMAGEDESCRIPTION3
        Get
            Return _TT_WEATHERIMAGEDESCRIPTION3
        End Get
        Set(value As String)
            If String.Equals(_TT_WEATHERIMAGEDESCRIPTION3, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WEATHERIMAGEDESCRIPTION3 = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WEATHERIMAGEDESCRIPTION3)))
        End Set
    End Property

    Public Property TT_WEATHERIMAGEDESCRIPTION4 As String Implements IRepository.TT_WEATHERIMAGEDESCRIPTION4
        Get
            Return _TT_WEATHERIMAGEDESCRIPTION4
        End Get
        Set(value As String)
            If String.Equals(_TT_WEATHERIMAGEDESCRIPTION4, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WEATHERIMAGEDESCRIPTION4 = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WEATHERIMAGEDESCRIPTION4)))
        End Set
    End Property

    ''' <summary>
    ''' Equality is checked against this property's own field only, so giving two of the numbered
    ''' descriptions the same text raises a notice for each.
    ''' </summary>
    Public Property TT_WEATHERIMAGEDESCRIPTION5 As String Implements IRepository.TT_WEATHERIMAGEDESCRIPTION5
        Get
            Return _TT_WEATHERIMAGEDESCRIPTION5
        End Get
        Set(value As String)
            If String.Equals(_TT_WEATHERIMAGEDESCRIPTION5, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WEATHERIMAGEDESCRIPTION5 = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WEATHERIMAGEDESCRIPTION5)))
        End Set
    End Property

    Public Property TT_WEATHERIMAGEDESCRIPTION6 As String Implements IRepository.TT_WEATHERIMAGEDESCRIPTION6
        Get
            Return _TT_WEATHERIMAGEDESCRIPTION6
        End Get
        Set(value As String)
            If String.Equals(_TT_WEATHERIMAGEDESCRIPTION6, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WEATHERIMAGEDESCRIPTION6 = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WEATHERIMAGEDESCRIPTION6)))
        End Set
    End Property

    Public Property TT_WEB As String Implements IRepository.TT_WEB
        Get
            Return _TT_WEB
        End Get
        Set(value As String)
            If String.Equals(_TT_WEB, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WEB = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WEB)))
        End Set
    End Property

    Public Property TT_WEBORDER As String Implements IRepository.TT_WEBORDER
        Get
            Return _TT_WEBORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_WEBORDER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WEBORDER = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WEBORDER)))
        End Set
    End Property

    ''' <summary>
    ''' The setters do no HTML or other encoding. The stored string is exactly what the caller
    ''' supplied.
    ''' </summary>
    Public Property TT_WEBORDERSTATUS As String Implements IRepository.TT_WEBORDERSTATUS
        Get
            Return _TT_WEBORDERSTATUS
        End Get
        Set(value As String)
            If String.Equals(_TT_WEBORDERSTATUS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WEBORDERSTATUS = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WEBORDERSTATUS)))
        End Set
    End Property

    Public Property TT_WEBORDERUPDATE As String Implements IRepository.TT_WEBORDERUPDATE
        Get
            Return _TT_WEBORDERUPDATE
        End Get
        Set(value As String)
            If String.Equals(_TT_WEBORDERUPDATE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WEBORDERUPDATE = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WEBORDERUPDATE)))
        End Set
    End Property

    Public Property TT_WEBORDERUPDATEANDSENDSMS As String Implements IRepository.TT_WEBORDERUPDATEANDSENDSMS
        Get
            Return _TT_WEBORDERUPDATEANDSENDSMS
        End Get
        Set(value As String)
            If String.Equals(_TT_WEBORDERUPDATEANDSENDSMS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WEBORDERUPDATEANDSENDSMS = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WEBORDERUPDATEANDSENDSMS)))
        End Set
    End Property

    Public Property TT_WEBSTATUS As String Implements IRepository.TT_WEBSTATUS
        Get
            Return _TT_WEBSTATUS
        End Get
        Set(value As String)
            If String.Equals(_TT_WEBSTATUS, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WEBSTATUS = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WEBSTATUS)))
        End Set
    End Property

    Public Property TT_WELCOME As String Implements IRepository.TT_WELCOME
        Get
            Return _TT_WELCOME
        End Get
        Set(value As String)
            If String.Equals(_TT_WELCOME, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WELCOME = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WELCOME)))
        End Set
    End Property

    Public Property TT_WINDOWSNAME As String Implements IRepository.TT_WINDOWSNAME
        Get
            Return _TT_WINDOWSNAME
        End Get
        Set(value As String)
            If String.Equals(_TT_WINDOWSNAME, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WINDOWSNAME = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WINDOWSNAME)))
        End Set
    End Property

    Public Property TT_WINDOWSSTARTUP As String Implements IRepository.TT_WINDOWSSTARTUP
        Get
            Return _TT_WINDOWSSTARTUP
        End Get
        Set(value As String)
            If String.Equals(_TT_WINDOWSSTARTUP, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_WINDOWSSTARTUP = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_WINDOWSSTARTUP)))
        End Set
    End Property

    ''' <summary>
    ''' A listener that subscribes to PropertyChanged with an empty or Nothing property name expects
    ''' all properties to refresh. No setter here raises that, because each one names itself.
    ''' </summary>
    Public Property TT_YES As String Implements IRepository.TT_YES
        Get
            Return _TT_YES
        End Get
        Set(value As String)
            If String.Equals(_TT_YES, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_YES = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_YES)))
        End Set
    End Property

    Public Property TT_YOUARENOWCLOCKEDOUT As String Implements IRepository.TT_YOUARENOWCLOCKEDOUT
        Get
            Return _TT_YOUARENOWCLOCKEDOUT
        End Get
        Set(value As String)
            If String.Equals(_TT_YOUARENOWCLOCKEDOUT, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_YOUARENOWCLOCKEDOUT = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_YOUARENOWCLOCKEDOUT)))
        End Set
    End Property

    Public Property TT_YOURRESERVATION As String Implements IRepository.TT_YOURRESERVATION
        Get
            Return _TT_YOURRESERVATION
        End Get
        Set(value As String)
            If String.Equals(_TT_YOURRESERVATION, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_YOURRESERVATION = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_YOURRESERVATION)))
        End Set
    End Property

    Public Property TT_YOURTABLE As String Implements IRepository.TT_YOURTABLE
        Get
            Return _TT_YOURTABLE
        End Get
        Set(value As String)
            If String.Equals(_TT_YOURTABLE, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_YOURTABLE = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_YOURTABLE)))
        End Set
    End Property

    Public Property TT_YOURTABLEISREADY As String Implements IRepository.TT_YOURTABLEISREADY
        Get
            Return _TT_YOURTABLEISREADY
        End Get
        Set(value As String)
            If String.Equals(_TT_YOURTABLEISREADY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_YOURTABLEISREADY = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_YOURTABLEISREADY)))
        End Set
    End Property

    ''' <summary>
    ''' The ordinal guard treats an all-whitespace value as real text, so replacing "" with " "
    ''' stores the space and raises a notice.
    ''' </summary>
    Public Property TT_ZEROAUTH As String Implements IRepository.TT_ZEROAUTH
        Get
            Return _TT_ZEROAUTH
        End Get
        Set(value As String)
            If String.Equals(_TT_ZEROAUTH, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_ZEROAUTH = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_ZEROAUTH)))
        End Set
    End Property

    Public Property TT_ACCEPTORDER As String Implements IRepository.TT_ACCEPTORDER
        Get
            Return _TT_ACCEPTORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_ACCEPTORDER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_ACCEPTORDER = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_ACCEPTORDER)))
        End Set
    End Property

    Public Property TT_REJECTORDER As String Implements IRepository.TT_REJECTORDER
        Get
            Return _TT_REJECTORDER
        End Get
        Set(value As String)
            If String.Equals(_TT_REJECTORDER, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_REJECTORDER = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_REJECTORDER)))
        End Set
    End Property

    ''' <summary>
    ''' This and the two properties before it follow the same guarded pattern as the rest of the
    ''' region, and they notify under their own names.
    ''' </summary>
    Public Property TT_MARKORDERREADY As String Implements IRepository.TT_MARKORDERREADY
        Get
            Return _TT_MARKORDERREADY
        End Get
        Set(value As String)
            If String.Equals(_TT_MARKORDERREADY, value, StringComparison.Ordinal) Then
                Return
            End If
            _TT_MARKORDERREADY = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(TT_MARKORDERREADY)))
        End Set
    End Property

    ''' <summary>
    ''' The language id is the one non-string member here, and equality is a plain integer compare.
    ''' Setting it notifies only under its own name; this setter does not touch or re-raise any of
    ''' the translated strings.
    ''' </summary>
    Public Property CurrentLanguageId As Integer Implements IRepository.CurrentLanguageId
        Get
            Return _CurrentLanguageId
        End Get
        Set(value As Integer)
            ' If the id currently holds 2, assigning 2 returns here with no event, while assigning
            ' 3 stores 3 and raises one notice for CurrentLanguageId.
            If _CurrentLanguageId = value Then
                Return
            End If
            _CurrentLanguageId = value
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(CurrentLanguageId)))
        End Set
    End Property

#End Region

    ''' <summary>
    ''' This is the single point where the interface's PropertyChanged event is raised. Every setter
    ''' and every wrapper below ends up here, so any change to how notices are raised belongs in
    ''' this method.
    ''' </summary>
    Protected Sub OnPropertyChanged(eventArgs As PropertyChangedEventArgs)
        ' VB's RaiseEvent does nothing when no handler is attached, so setting a property before
        ' any view subscribes is harmless. Handlers run one after another on the calling thread
        ' before this returns.
        RaiseEvent INotifyPropertyChanged_PropertyChanged(Me, eventArgs)
    End Sub

    ''' <summary>
    ''' The other names the setters raise their notices by; each hands on to OnPropertyChanged.
    ''' </summary>
    Protected Sub OnPropertyChanged(propertyName As String)
        ' A new event-args object is built from the given name, then the call goes to the overload
        ' above. A misspelled name still raises an event, but no binding will match it.
        OnPropertyChanged(New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' This passes the same event-args object straight through, so callers of this wrapper raise
    ''' exactly the notice OnPropertyChanged would.
    ''' </summary>
    Private Sub NotifyPropertyChanged(eventArgs As PropertyChangedEventArgs)
        OnPropertyChanged(eventArgs)
    End Sub

    ''' <summary>
    ''' This is another direct pass-through to OnPropertyChanged with the arguments unchanged; it
    ''' adds no filtering or thread switching.
    ''' </summary>
    Private Sub SendPropertyChanged(eventArgs As PropertyChangedEventArgs)
        OnPropertyChanged(eventArgs)
    End Sub

    ''' <summary>
    ''' The event-args overload forwards as it is. The string overload below builds new event args
    ''' by way of the OnPropertyChanged(String) overload.
    ''' </summary>
    Private Sub RaisePropertyChanged(eventArgs As PropertyChangedEventArgs)
        OnPropertyChanged(eventArgs)
    End Sub

    ''' <summary>
    ''' Because this goes through OnPropertyChanged(String), a Nothing or empty name is passed on
    ''' unchecked as the event's property name.
    ''' </summary>
    Private Sub RaisePropertyChanged(propertyName As String)
        OnPropertyChanged(propertyName)
    End Sub

    ''' <summary>
    ''' This forwards to OnPropertyChanged with the same arguments, so a translated-text notice is
    ''' indistinguishable from any other property notice.
    ''' </summary>
    Private Sub OnTranslatedTextChanged(eventArgs As PropertyChangedEventArgs)
        OnPropertyChanged(eventArgs)
    End Sub

    ''' <summary>
    ''' Reads four stored settings one at a time, each awaited before the next starts, fills a new
    ''' settings object, and only then replaces LabelPrinterSettings.
    ''' </summary>
    Private Async Function GetLabelPrinterSettings() As Task
        Try
            ' Building into a local object means a failure partway through never leaves
            ' LabelPrinterSettings half filled. The old value stays until all four reads have
            ' finished.
            Dim settings As New LabelPrinterSettings
            With settings
                ' The setting keys differ from the property names: "LabelPrintOptionals" fills
                ' LabelPrintModifiers, and "BusinessTelephone" further down fills BusinessPhone.
                ' Renaming either the key or the property means editing this mapping.
                .LabelPrintModifiers = Await GetBooleanSetting("LabelPrintOptionals")
                .BusinessName = Await GetStringSetting("BusinessName")
                .BusinessAddress = Await GetStringSetting("BusinessAddress")
                ' Each await runs only after the previous one completes, so the total time is the
                ' sum of the four reads and a failure stops the remaining ones.
                .BusinessPhone = Await GetStringSetting("BusinessTelephone")
            End With
            ' This single assignment is the only point where the new settings become visible to
            ' the rest of the repository.
            LabelPrinterSettings = settings
        Catch ex As Exception
            ' The exception is logged with this method's name, a source path and a number, and
            ' then it is swallowed. A caller awaiting this Task sees it complete normally and
            ' cannot tell that the settings were left unchanged.
            ErrorLog.WriteErrorLog(ex, "GetLabelPrinterSettings", "C:\Users\builder\Desktop\Welsanex9\.Net Projects\PosViewModelsShared\Data\LabelPrinter.vb", 17)
        End Try
    End Function

End Class
