' Plain data record with no behavior; the Key attribute makes ID the identity that an
' attribute-driven mapper uses for each row.
Option Explicit On
Option Infer On

Imports System.ComponentModel.DataAnnotations.Schema
Imports System.ComponentModel.DataAnnotations

Public Class Review
    <Key>
    Public Property ID As Integer
    Public Property Description As String
    Public Property Value As String
    Public Property ItemId As Integer
    Public Property StoreId As String
    Public Property Position As Integer
End Class
