' Holds one location setting for data binding: its name, description and category with translated
' forms, a data type, and one value slot per kind (boolean, date, number, string, time, combo-box
' choice). Setting any value slot raises PropertyChanged with that property's name and then
' SettingChangedEvent carrying the instance. The visibility flags, the registry fields and
' ComboBoxItems are plain properties that raise nothing, so a bound view is not told when they are
' reassigned.
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Configuration
Imports System.Xml.Serialization
Imports Welsanex.Settings
Imports SettingsHelpers.ErrorLog
Imports LormeTia

Public Class LocationSettingsInfo
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' The handler gets the whole setting, not a property name, so a subscriber has to read
    ''' SettingType or the value slots to learn what changed.
    ''' </summary>
    Public Delegate Sub SettingChangedEventHandler(setting As LocationSettingsInfo)

    Public Event SettingChangedEvent As SettingChangedEventHandler

    Protected Overridable Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub

    Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' The value slots are assigned through their setters, so both events fire here too, but no
    ''' handler can be attached yet. Date and time both start at the current moment.
    ''' </summary>
    Public Sub New()
        Try
            SettingID = 0
            Name = String.Empty
            TranslatedName = String.Empty
            Description = String.Empty
            TranslatedDescription = String.Empty
            Category = String.Empty
            TranslatedCategory = String.Empty
            SettingType = LormeTia.Enums.eLocationSettingDataType._string
            BooleanValue = False
            DateValue = Now
            NumericValue = 0.00
            StringValue = String.Empty
            TimeValue = Now
            ' The item list starts empty rather than Nothing, so callers can add items without
            ' creating it first. ComboBoxSelectedItem is left as Nothing.
            ComboBoxItems = New ObservableCollection(Of cItemData.ItemData)

        Catch ex As Exception
            ' A failure is only written to the error log and the object is still returned,
            ' possibly with later fields unset.
            WriteErrorLog(ex)
        End Try
    End Sub

    Property HelpID As Integer
    Property CategoryID As Integer
    Property ReadOnlyTextBlockVisible As Boolean
    Property RegistryValue As String
    Property RegistrySubKey As String
    Property RegistryValueName As String
    Property SettingID As Integer
    Public Property [Name] As String
    Property TranslatedName As String
    Public Property Description As String
    Property TranslatedDescription As String
    Public Property Category As String
    Property TranslatedCategory As String
    Property SettingType As LormeTia.Enums.eLocationSettingDataType

    Private _booleanValue As Boolean

    ''' <summary>
    ''' Every value setter keeps the same order: store the field, raise PropertyChanged, then
    ''' SettingChangedEvent, so SettingChangedEvent handlers already see the new value. Both events
    ''' fire even when the new value equals the old one.
    ''' </summary>
    Public Property BooleanValue As Boolean
        Get
            Return _booleanValue
        End Get
        Set(value As Boolean)
            _booleanValue = value
            OnPropertyChanged("BooleanValue")
            RaiseEvent SettingChangedEvent(Me)
        End Set
    End Property

    Private _dateValue As Date
    Public Property DateValue As Date
        Get
            Return _dateValue
        End Get
        Set(value As Date)
            _dateValue = value
            OnPropertyChanged("DateValue")
            RaiseEvent SettingChangedEvent(Me)
        End Set
    End Property

    Private _numericValue As Double

    Public Property NumericValue As Double
        Get
            Return _numericValue
        End Get
        Set(value As Double)
            _numericValue = value
            OnPropertyChanged("NumericValue")
            RaiseEvent SettingChangedEvent(Me)
        End Set
    End Property

    Private _stringValue As String

    Public Property StringValue As String
        Get
            Return _stringValue
        End Get
        Set(value As String)
            _stringValue = value
            OnPropertyChanged("StringValue")
            RaiseEvent SettingChangedEvent(Me)
        End Set
    End Property
    Private _timeValue As Date
    Public Property TimeValue As Date
        Get
            Return _timeValue
        End Get
        Set(value As Date)
            _timeValue = value
            OnPropertyChanged("TimeValue")
            RaiseEvent SettingChangedEvent(Me)
        End Set
    End Property

    Public Property BooleanVisible As Boolean
    Public Property DateVisible As Boolean
    Public Property IntegerTextBoxVisible As Boolean
    Public Property DoubleTextBoxVisible As Boolean
    Public Property StringVisible As Boolean
    Public Property TimeVisible As Boolean
    Public Property ComboBoxVisible As Boolean
    Private _ComboBoxItems As ObservableCollection(Of cItemData.ItemData)
    ''' <summary>
    ''' Assigning a new collection raises no notification. Only adds and removes inside the current
    ''' collection are announced, through the collection's own events.
    ''' </summary>
    Public Property ComboBoxItems As ObservableCollection(Of cItemData.ItemData)
        Get
            Return _ComboBoxItems
        End Get
        Set(value As ObservableCollection(Of cItemData.ItemData))
            _ComboBoxItems = value
        End Set
    End Property

    Private _comboBoxSelectedItem As cItemData.ItemData

    ''' <summary>
    ''' The chosen item is not checked against ComboBoxItems, so any item, or Nothing, is stored and
    ''' announced.
    ''' </summary>
    Public Property ComboBoxSelectedItem As cItemData.ItemData
        Get
            Return _comboBoxSelectedItem
        End Get
        Set(value As cItemData.ItemData)
            _comboBoxSelectedItem = value
            OnPropertyChanged("ComboBoxSelectedItem")
            RaiseEvent SettingChangedEvent(Me)
        End Set
    End Property


End Class
