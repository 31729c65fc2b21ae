' Entity row for an optional group, holding labels, flags, five level values, markup, limits,
' colors and an optional grid size, keyed by OptionalGroupID. Its NotMapped members carry
' in-memory lists of optionals and levels plus display state that the table does not store.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Public Class OptionalGroup
    <Key()>
    Public Property OptionalGroupID As Integer
    Public Property OptionalGroupDescription As String
    Public Property Language2 As String
    Public Property Disable As Boolean
    Public Property Exclusive As Boolean
    Public Property OptionalLevel1 As Integer
    Public Property OptionalLevel2 As Integer
    Public Property OptionalLevel3 As Integer
    Public Property OptionalLevel4 As Integer
    Public Property OptionalLevel5 As Integer
    Public Property Markup As Double
    Public Property OptionalType As Integer
    Public Property IngredientsIncluded As Integer
    Public Property IngredientsPrefix As String
    Public Property MaximumAllowed As Double
    Public Property PreventDuplicateModifierLevels As Double
    Public Property dnBackground As String
    Public Property dnForeground As String
    ''' <summary>
    ''' A null database value maps to Nothing here rather than zero.
    ''' </summary>
    Public Property Rows As Nullable(Of Int32)
    Public Property Columns As Nullable(Of Int32)
    ''' <summary>
    ''' Each instance starts with its own empty list, so Add works without a null check, and the
    ''' list is never filled from the table.
    ''' </summary>
    <NotMapped()>
    Public Property Optionals As New List(Of [Optional])
    <NotMapped()>
    Public Property OptionalLevels As New List(Of OptionalLevel)
    <NotMapped()>
    Public Property Mandatory As Boolean
    <NotMapped()>
    Public Property PanelClass As String
    <NotMapped()>
    Public Property StoreId As String
End Class
