' Holds one location setting with a nullable Boolean value, keyed by SettingID and grouped by
' LocationSettingsTypeID.
Imports System
Imports System.ComponentModel.DataAnnotations


Public Class LocationSettingBoolean
    <Key>
    Public Property SettingID() As Integer
    Public Property SettingKey() As String
    Public Property SettingValue() As Boolean?
    Public Property Description() As String
    Public Property HelpID() As Integer?
    Public Property LocationSettingsTypeID() As Integer
End Class
