' Entity row pairing an item id with an optional group id, ordered by SortOrder, with
' MenuOptionalMapId as primary key.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Public Class MenuOptionalAssignment
    <Key()>
    Public Property MenuOptionalMapId As Integer
    Public Property RegularItemId As Integer
    Public Property OptionalGroupId As Integer
    Public Property SortOrder As Integer
    Public Property Mandatory As Boolean
    ''' <summary>
    ''' StoreId has no column, so it is never saved or loaded with the row.
    ''' </summary>
    <NotMapped()>
    Public Property StoreId As String
End Class
