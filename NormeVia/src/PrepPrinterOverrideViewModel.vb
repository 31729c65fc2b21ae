' Holds the view model behind a screen that edits twelve prep printer mappings and a tablet
' override flag, all kept in Xamarin.Essentials Preferences. The constructor subscribes to a
' messenger message that triggers a reload, wires two relay commands, and then loads the data.
' Each command handler first writes one preference. It then calls GetPrepPrinterMapping, which
' rebuilds the whole collection from storage, so the screen always shows the stored values. Every
' method logs exceptions and swallows them instead of rethrowing.
Imports System.Runtime.CompilerServices
Imports System.Windows.Input
Imports NormeVia.ViewModels.Base
Imports LormeTia
Imports System.Collections.ObjectModel
Imports PosExtensions.Utilities
Imports SettingsHelpers
Imports CommunityToolkit.MVVM.Messaging
Imports CommunityToolkit.MVVM.Input
Imports EditTableMessage = LormeTia.StandardMessages.GetPrepPrinterMappingMessage

Partial Public Class PrepPrinterOverrideViewModel
    Inherits BaseViewModel


#Region "Observables"
    ''' <summary>
    ''' Each reload replaces this collection with a new instance rather than changing the existing
    ''' one. The setter therefore raises a change notification on every reload.
    ''' </summary>
    Private _PrepPrinterMapping As ObservableCollection(Of PrepPrinterMapping)
    Public Property PrepPrinterMapping() As ObservableCollection(Of PrepPrinterMapping)
        Get
            Return _PrepPrinterMapping
        End Get
        Set(ByVal value As ObservableCollection(Of PrepPrinterMapping))
            If Equals(_PrepPrinterMapping, value) Then Return
            _PrepPrinterMapping = value
            OnPropertyChanged(NameOf(PrepPrinterMapping))
        End Set
    End Property
    Private _TabletPrepPrintersAllowOverride As Boolean
    Public Property TabletPrepPrintersAllowOverride() As Boolean
        Get
            Return _TabletPrepPrintersAllowOverride
        End Get
        Set(ByVal value As Boolean)
            If _TabletPrepPrintersAllowOverride = value Then Return
            _TabletPrepPrintersAllowOverride = value
            OnPropertyChanged(NameOf(TabletPrepPrintersAllowOverride))
        End Set
    End Property
    ''' <summary>
    ''' GetPrepPrinterMapping sets this text from TabletPrepPrintersAllowOverride. It does not
    ''' change on its own.
    ''' </summary>
    Private _TabletPrepPrintersAllowOverrideButtonText As String
    Public Property TabletPrepPrintersAllowOverrideButtonText() As String
        Get
            Return _TabletPrepPrintersAllowOverrideButtonText
        End Get
        Set(ByVal value As String)
            If String.Equals(_TabletPrepPrintersAllowOverrideButtonText, value, StringComparison.Ordinal) Then Return
            _TabletPrepPrintersAllowOverrideButtonText = value
            OnPropertyChanged(NameOf(TabletPrepPrintersAllowOverrideButtonText))
        End Set
    End Property
    Private _TabletPrepPrinterChangeCommand As ICommand
    Public Property TabletPrepPrinterChangeCommand() As ICommand
        Get
            Return _TabletPrepPrinterChangeCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_TabletPrepPrinterChangeCommand, value) Then Return
            _TabletPrepPrinterChangeCommand = value
            OnPropertyChanged(NameOf(TabletPrepPrinterChangeCommand))
        End Set
    End Property
    Private _TabletPrepPrinterChangeTypeCommand As ICommand
    Public Property TabletPrepPrinterChangeTypeCommand() As ICommand
        Get
            Return _TabletPrepPrinterChangeTypeCommand
        End Get
        Set(ByVal value As ICommand)
            If Equals(_TabletPrepPrinterChangeTypeCommand, value) Then Return
            _TabletPrepPrinterChangeTypeCommand = value
            OnPropertyChanged(NameOf(TabletPrepPrinterChangeTypeCommand))
        End Set
    End Property
#End Region

#Region "New"
    Sub New()
        Try
            ' The messenger holds only a weak reference to this view model. The message's content
            ' is ignored, and any EditTableMessage simply causes a full reload.
            WeakReferenceMessenger.Default.Register(Of EditTableMessage)(Me, Sub() GetPrepPrinterMapping())

            ' The command parameter is an Object and is converted to the handler's integer id. An
            ' id of 0 toggles the override flag, and any other id cycles that prep printer's
            ' destination.
            TabletPrepPrinterChangeCommand = New RelayCommand(Of Object)(Sub(x) TabletPrepPrinterChange(x))
            TabletPrepPrinterChangeTypeCommand = New RelayCommand(Of Object)(Sub(x) TabletPrepPrinterChangeType(x))
            InitialSetup()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub
#End Region

#Region "GetData"
    Sub InitialSetup()
        Try
            GetPrepPrinterMapping()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub GetPrepPrinterMapping()
        Try

            PrepPrinterMapping = New ObservableCollection(Of PrepPrinterMapping)
            Dim y As PrepPrinterMapping
            ' Builds entries with ids 1 to 12 and labels "PREP 1" to "PREP 12". A type that was
            ' never stored falls back to the default "0".
            For i = 1 To 12
                y = New PrepPrinterMapping
                y.PrepPrinterId = i
                y.PrepPrinterText = "PREP " + CStr(i)
                y.DestinationPrinterId = MiscUtilities.GetTabletPrepPrinterMap(i)
                y.PrepPrinterType = CInt(Xamarin.Essentials.Preferences.Get("PREPPRINTERTYPE" + CStr(i), "0"))
                PrepPrinterMapping.Add(y)
            Next

            TabletPrepPrintersAllowOverride = MiscUtilities.GetTabletPrepPrintersAllowOverride()
            TabletPrepPrintersAllowOverrideButtonText = If(TabletPrepPrintersAllowOverride, TT_YES, TT_NO)


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "Edit"
    Private Sub TabletPrepPrinterChange(ByVal prepPrinterId As Int32)
        Try
            ' The id 0 is reserved for the override flag and matches no prep printer entry.
            If prepPrinterId = 0 Then
                TabletPrepPrintersAllowOverride = Not TabletPrepPrintersAllowOverride
                ' In VB, CInt(True) is -1, so Math.Abs stores True as 1 and False as 0.
                Xamarin.Essentials.Preferences.Set("PrepPrintersAllowOverride", Math.Abs(CInt(TabletPrepPrintersAllowOverride)))
            Else
                Dim Change As Integer = 1
                Dim prepMap As PrepPrinterMapping = PrepPrinterMapping.Where(Function(p) p.PrepPrinterId = prepPrinterId).FirstOrDefault
                ' Advances the destination within 1 to 10 and wraps back to 1. For example, 3
                ' becomes 4, while 10 and anything above it become 1.
                If prepMap.DestinationPrinterId < 10 Then Change = prepMap.DestinationPrinterId + 1
                Xamarin.Essentials.Preferences.Set("PREPPRINTER" + prepPrinterId.ToString, Change.ToString)
            End If
            ' Reloading reads the flag and mappings back from storage, so the button text and list
            ' match what was just saved.
            GetPrepPrinterMapping()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub TabletPrepPrinterChangeType(ByVal prepPrinterId As Integer)
        Try
            Dim prepMap As PrepPrinterMapping = PrepPrinterMapping.Where(Function(x) x.PrepPrinterId = prepPrinterId).FirstOrDefault
            Dim change As Integer = prepMap.PrepPrinterType
            ' A type of 0 becomes 1, and any other value becomes 0.
            change = If(change = 0, 1, 0)
            prepMap.PrepPrinterType = change
            Xamarin.Essentials.Preferences.Set("PREPPRINTERTYPE" + prepPrinterId.ToString, change.ToString)
            ' The reload discards prepMap and builds new entries from the PREPPRINTERTYPE
            ' preferences, so only the saved value persists.
            GetPrepPrinterMapping()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

#End Region

End Class
