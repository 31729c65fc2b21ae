' Holds Android release details for data binding: each setter stores its value in a private field
' and then raises PropertyChanged with the property's own name, so a bound view reloads that one
' value. The event fires on every assignment, even when the new value equals the old. No code in
' the class derives UpdateAvailable from the version fields, so whoever fills the object must set
' each property itself.
Imports System.ComponentModel

Namespace Global.LormeTia
    ''' <summary>
    ''' The newest Android release as the release feed reports it, and what the program info page
    ''' shows beside it: the version installed and whether an update is waiting.
    ''' </summary>
    Public Class AndroidPosReleaseInfo
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' The backing fields are written only by the setters below, which keeps every change
        ''' announced through PropertyChanged.
        ''' </summary>
        Private _Version As String
        Private _PosVersion As String
        Private _InstalledVersion As String
        Private _TimeStamp As DateTime
        Private _LastCheck As DateTime
        Private _UpdateAvailable As Boolean

        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so properties can be set before any
        ''' binding exists.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Property Version As String
            Get
                Return _Version
            End Get
            Set(value As String)
                _Version = value
                ' NameOf yields "Version", so renaming the property also changes the name that
                ' listeners receive.
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Version)))
            End Set
        End Property

        Public Property PosVersion As String
            Get
                Return _PosVersion
            End Get
            Set(value As String)
                _PosVersion = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(PosVersion)))
            End Set
        End Property

        Public Property InstalledVersion As String
            Get
                Return _InstalledVersion
            End Get
            Set(value As String)
                _InstalledVersion = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(InstalledVersion)))
            End Set
        End Property

        Public Property TimeStamp As DateTime
            Get
                Return _TimeStamp
            End Get
            Set(value As DateTime)
                _TimeStamp = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(TimeStamp)))
            End Set
        End Property

        Public Property LastCheck As DateTime
            Get
                Return _LastCheck
            End Get
            Set(value As DateTime)
                _LastCheck = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(LastCheck)))
            End Set
        End Property

        Public Property UpdateAvailable As Boolean
            Get
                Return _UpdateAvailable
            End Get
            Set(value As Boolean)
                _UpdateAvailable = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(UpdateAvailable)))
            End Set
        End Property
    End Class
End Namespace
