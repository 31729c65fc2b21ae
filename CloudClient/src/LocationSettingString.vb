' Holds one location setting with a String value that may be Nothing, keyed by SettingID and
' grouped by LocationSettingsTypeID.
Imports System
Imports System.ComponentModel.DataAnnotations


Public Class LocationSettingString
    <Key>
    Public Property SettingID() As Integer
    Public Property SettingKey() As String
    Public Property SettingValue() As String
    Public Property Description() As String
    Public Property HelpID() As Integer?
    Public Property LocationSettingsTypeID() As Integer
End Class
