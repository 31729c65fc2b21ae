' Reorders an ObservableCollection in place by a key selector, ascending, descending or with a
' custom comparer. Both Sort overloads build a LINQ ordering over Items and pass it to ApplySort,
' which moves the existing items instead of clearing and re-adding them.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Linq.Expressions

Public Class SortableObservableCollection(Of T)
    Inherits ObservableCollection(Of T)

    Public Sub New(ByVal list As List(Of T))
        MyBase.New(list)
    End Sub

    Public Overloads Sub Sort(Of TKey)(ByVal keySelector As Func(Of T, TKey), ByVal direction As ListSortDirection)

        Select Case direction
            Case ListSortDirection.Ascending
                ApplySort(Items.OrderBy(keySelector))
                Exit Select

            Case ListSortDirection.Descending
                ApplySort(Items.OrderByDescending(keySelector))
                Exit Select
        End Select
    End Sub

    Public Overloads Sub Sort(Of TKey)(ByVal keySelector As Func(Of T, TKey), ByVal comparer As IComparer(Of TKey))
        ApplySort(Items.OrderBy(keySelector, comparer))
    End Sub

    Private Sub ApplySort(ByVal sortedItems As IEnumerable(Of T))
        ' The ordering is copied into a list so target positions come from a fixed snapshot while
        ' Move rearranges Items. For [C,A,B] ascending, A moves from 1 to 0 giving [A,C,B], then B
        ' from 2 to 1 giving [A,B,C].
        Dim sortedItemsList = sortedItems.ToList()

        For Each item As T In sortedItemsList
            Move(IndexOf(item), sortedItemsList.IndexOf(item))
        Next
    End Sub

End Class
