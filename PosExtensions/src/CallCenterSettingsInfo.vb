''' <summary>
''' Holds call-center connection and behaviour settings as bindable properties. Only Enabled does
''' more than store its value: its setter starts a background save under the key "CallCenterEnabled"
''' and then raises PropertyChanged. Every other property just stores its value, so bindings are not
''' refreshed when those values change. Until they are assigned, the strings are Nothing, the
''' Booleans False and the integers 0.
''' </summary>
Public Class CallCenterSettingsInfo
  Implements ComponentModel.INotifyPropertyChanged
  Private _enabled As Boolean
  Public Property Enabled() As Boolean
    Get
      Return _enabled
    End Get
    Set(value As Boolean)
      _enabled = value
      ' The save task is not awaited, so the setter returns, and the change is announced, before
      ' the save finishes. Any exception from the save is not observed here.
      Task.Run(Async Function() Await SaveBool("CallCenterEnabled", value))
      OnPropertyChanged("Enabled")
    End Set
  End Property
  Private _MerchantId As String
  Public Property MerchantId() As String
    Get
      Return _MerchantId
    End Get
    Set(value As String)
      ' No change notification is raised here, unlike for Enabled.
      _MerchantId = value
    End Set
  End Property

  Private _UserName As String
  Public Property UserName() As String
    Get
      Return _UserName
    End Get
    Set(value As String)
      _UserName = value
    End Set
  End Property
  Private _Password As String
  Public Property Password() As String
    Get
      Return _Password
    End Get
    Set(value As String)
      _Password = value
    End Set
  End Property

  Private _StoreId As String
  Public Property StoreId() As String
    Get
      Return _StoreId
    End Get
    Set(value As String)
      _StoreId = value
    End Set
  End Property

  Private _Url As String
  Public Property Url() As String
    Get
      Return _Url
    End Get
    Set(value As String)
      _Url = value
    End Set
  End Property

  Private _AutoPrintReceipt As Boolean
  Public Property AutoPrintReceipt() As Boolean
    Get
      Return _AutoPrintReceipt
    End Get
    Set(value As Boolean)
      _AutoPrintReceipt = value
    End Set
  End Property

  Private _DefaultUserId As Integer
  Public Property DefaultUserId() As Integer
    Get
      Return _DefaultUserId
    End Get
    Set(value As Integer)
      _DefaultUserId = value
    End Set
  End Property

  Private _UpdateInterval As Integer
  Public Property UpdateInterval() As Integer
    Get
      Return _UpdateInterval
    End Get
    Set(value As Integer)
      _UpdateInterval = value
    End Set
  End Property



  Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
  ''' <summary>
  ''' Raises PropertyChanged with the name it is given. In this class only the Enabled setter calls
  ''' it, passing "Enabled".
  ''' </summary>
  Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)
    RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(PropertyName))

  End Sub

End Class
