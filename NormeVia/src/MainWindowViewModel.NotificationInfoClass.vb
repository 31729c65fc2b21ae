' Holds the display state of one notification banner as five bindable values: background, icon
' path data, title, message and opacity. Each setter raises PropertyChanged through the shared
' OnPropertyChanged helper, and only when the value actually changes. The main view model keeps
' one instance in its Notification property. Changes made here therefore notify bindings on this
' object, not on the main view model.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers
Imports LormeTia

Partial Public Class MainWindowViewModel
    Inherits ViewModels.Base.BaseViewModel

    Public Class NotificationInfo : Implements INotifyPropertyChanged

        Private _Background As String
        Public Property Background() As String
            Get
                Return _Background
            End Get
            Set(value As String)
                ' String.Equals with two arguments compares ordinally and treats two Nothing
                ' values as equal, so assigning the same text again, or Nothing over Nothing,
                ' raises no event.
                If String.Equals(_Background, value) Then Return
                _Background = value
                OnPropertyChanged(New PropertyChangedEventArgs(NameOf(Background)))
            End Set
        End Property

        Private _IconData As String
        Public Property IconData() As String
            Get
                Return _IconData
            End Get
            Set(value As String)
                If String.Equals(_IconData, value) Then Return
                _IconData = value
                OnPropertyChanged(New PropertyChangedEventArgs(NameOf(IconData)))
            End Set
        End Property

        Private _Title As String
        Public Property Title() As String
            Get
                Return _Title
            End Get
            Set(value As String)
                If String.Equals(_Title, value) Then Return
                _Title = value
                OnPropertyChanged(New PropertyChangedEventArgs(NameOf(Title)))
            End Set
        End Property

        Private _Message As String
        Public Property Message() As String
            Get
                Return _Message
            End Get
            Set(value As String)
                If String.Equals(_Message, value) Then Return
                _Message = value
                OnPropertyChanged(New PropertyChangedEventArgs(NameOf(Message)))
            End Set
        End Property

        Private _Opacity As Double
        Public Property Opacity() As Double
            Get
                Return _Opacity
            End Get
            Set(value As Double)
                ' This is plain Double equality: NaN never equals itself, so assigning NaN raises
                ' the event on every set, while 0.0 and -0.0 count as equal.
                If _Opacity = value Then Return
                _Opacity = value
                OnPropertyChanged(New PropertyChangedEventArgs(NameOf(Opacity)))
            End Set
        End Property


        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' With no handlers attached, RaiseEvent does nothing.
        ''' </summary>
        Protected Sub OnPropertyChanged(eventArgs As PropertyChangedEventArgs)
            RaiseEvent PropertyChanged(Me, eventArgs)
        End Sub
    End Class

End Class
