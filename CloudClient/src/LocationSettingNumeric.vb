' Holds one location setting with a nullable Double value, keyed by SettingID and grouped by
' LocationSettingsTypeID.
Imports System
Imports System.ComponentModel.DataAnnotations


Public Class LocationSettingNumeric
    <Key>
    Public Property SettingID() As Integer
    Public Property SettingKey() As String
    Public Property SettingValue() As Double?
    Public Property Description() As String
    Public Property HelpID() As Integer?
    Public Property LocationSettingsTypeID() As Integer
End Class
