' Extends an observable collection so that a property change on any member item is raised as a
' change of the collection. The collection's own CollectionChanged handler hooks the
' PropertyChanged event of each added item and unhooks it from each removed one.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel

Public NotInheritable Class ObservableCollectionHelper(Of T As INotifyPropertyChanged)
    Inherits ObservableCollection(Of T)

    Public Sub New()
        AddHandler CollectionChanged, AddressOf FullObservableCollectionCollectionChanged
    End Sub
    Public Sub New(pItems As IEnumerable(Of T))
        ' Chaining to the parameterless constructor registers the handler first, so each initial
        ' Add hooks its item.
        Me.New()
        For Each item As T In pItems
            Me.Add(item)
        Next
    End Sub

    Private Sub FullObservableCollectionCollectionChanged(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As INotifyPropertyChanged In e.NewItems
                AddHandler item.PropertyChanged, AddressOf ItemPropertyChanged
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As INotifyPropertyChanged In e.OldItems
                RemoveHandler item.PropertyChanged, AddressOf ItemPropertyChanged
            Next
        End If
    End Sub
    Private Sub ItemPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        ' Reports a Replace of the item with itself at its current index, which prompts bound
        ' views to refresh that entry.
        Dim args As NotifyCollectionChangedEventArgs = New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Replace, sender, sender, IndexOf(DirectCast(sender, T)))
        OnCollectionChanged(args)
    End Sub
End Class
