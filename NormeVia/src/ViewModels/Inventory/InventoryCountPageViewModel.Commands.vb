' Filters the on-hand item list for display and handles the page's button and item commands.
' FilterList reads the full list and the search, category, count-time, aisle and reorder
' selections declared in the main class file. In one pass it replaces the filtered collection and
' the total-value text. GetCategoriesInUse and SetReorderQueryCombo build picker lists once data
' is loaded. MainButtonClicked and ItemSelected set up a view model resolved from the Ioc
' container, then send a push message to navigate.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Windows.Input
Imports LormeTia
Imports LormeTia.StandardMessages
Imports NormeVia.ViewModels.BarcodeScannerPage
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Messaging
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Namespace ViewModels.Inventory
  Partial Public Class InventoryCountPageViewModel

#Region "Binding Commands"

    ''' <summary>
    ''' Set in the constructor to a relay command that forwards its parameter to ItemSelected.
    ''' </summary>
    Private _ItemSelectedCommand As ICommand

    Public Overloads Property ItemSelectedCommand As ICommand
      Get
        Return _ItemSelectedCommand
      End Get
      Set(ByVal value As ICommand)
        If Equals(_ItemSelectedCommand, value) Then Return
        _ItemSelectedCommand = value
        OnPropertyChanged(nameof(ItemSelectedCommand))
      End Set
    End Property


#End Region

#Region "Binding Commands"

    Private _ReorderQueryList As ObservableCollection(Of ReorderQueryType)
    Public Overloads Property ReorderQueryList As ObservableCollection(Of ReorderQueryType)
      Get
        Return _ReorderQueryList
      End Get
      Set(ByVal value As ObservableCollection(Of ReorderQueryType))
        If Equals(_ReorderQueryList, value) Then Return
        _ReorderQueryList = value

        OnPropertyChanged(nameof(ReorderQueryList))
      End Set
    End Property

    ''' <summary>
    ''' 0 shows every matching item and 1 only low-stock items, matching the Values built by
    ''' SetReorderQueryCombo; any other value leaves the filtered list empty. Its setter does not
    ''' rerun FilterList itself.
    ''' </summary>
    Private _ReorderQueryTypeId As Integer

    Public Property ReorderQueryTypeId() As Integer
      Get
        Return _ReorderQueryTypeId
      End Get
      Set(value As Integer)
        If _ReorderQueryTypeId = value Then Return
        _ReorderQueryTypeId = value
        OnPropertyChanged(nameof(ReorderQueryTypeId))
      End Set
    End Property

    Private _TotalValueText As String
    Public Overloads Property TotalValueText As String
      Get
        Return _TotalValueText
      End Get
      Set(ByVal value As String)
        If String.Equals(_TotalValueText, value, StringComparison.Ordinal) Then
          Return
        End If
        _TotalValueText = value

        OnPropertyChanged(NameOf(TotalValueText))
      End Set
    End Property
#End Region

    ''' <summary>
    ''' Only the display texts come from the caller; the values 0 and 1 are fixed because FilterList
    ''' branches on them.
    ''' </summary>
    Private Sub SetReorderQueryCombo(allText As String, lowStockText As String)
      Try
        Dim list = New List(Of ReorderQueryType)
        list.Add(New ReorderQueryType With {.Text = allText, .Value = 0})
        list.Add(New ReorderQueryType With {.Text = lowStockText, .Value = 1})
        ReorderQueryList = New ObservableCollection(Of ReorderQueryType)(list)
        list = Nothing
      Catch ex As Exception
        ErrorLog.WriteErrorLog(ex)
      End Try
    End Sub

#Region "Button Clicked Commands"

    ''' <summary>
    ''' Nothing happens until the full list has been loaded. A failure, such as a Nothing ItemName
    ''' or a Nothing selection, is logged and leaves the previous filtered list and total in place.
    ''' </summary>
    Public Sub FilterList()

      Try
        If Not InventoryQuantityOnHandListAll Is Nothing Then

          Dim FilteredList = New List(Of InventoryQuantityOnHand)
          Dim TotalValue As Double = 0.0
          Dim ListBase = InventoryQuantityOnHandListAll.ToList()
          ' Len of Nothing is 0, so a Nothing filter skips the search; matching is a lower-cased
          ' substring test, so "salt" matches "Sea Salt".
          If Len(Filter) > 0 Then
            ListBase = ListBase.Where(Function(x) x.ItemName.ToLower.Contains(Filter.ToLower)).ToList
          End If
          Dim ListFiltered As IEnumerable(Of InventoryQuantityOnHand)
          ' Category id 0 is the "All Categories" entry, so only a positive id narrows by
          ' category.
          If SelectedInventoryCategory.InventoryCategoryId > 0 Then
            ' -1 is the "Any" entry of the count-time list built in InitialSetup.
            If SelectedCountTime = -1 Then
              ListFiltered = ListBase.Where(Function(x) x.InventoryCategoryId = SelectedInventoryCategory.InventoryCategoryId)
            Else
              ListFiltered = ListBase.Where(Function(x) x.InventoryCategoryId = SelectedInventoryCategory.InventoryCategoryId AndAlso
                                                        x.CountTime = SelectedCountTime)
            End If
            If SelectedInventoryAisle.AisleId > 0 Then
              ListFiltered = ListFiltered.Where(Function(x) x.AisleId = SelectedInventoryAisle.AisleId)
            End If

            For Each i In ListFiltered
              TotalValue += i.QuantityRemainingValue
              ' The total counts every item that passes the category, count-time and aisle
              ' filters, even items the low-stock mode leaves out. An item is low stock when it
              ' has a positive reorder level at or above its remaining quantity: level 5 with 3
              ' remaining is included, while level 0 never is.
              If ReorderQueryTypeId = 1 AndAlso i.ReorderLevel > 0 AndAlso i.ReorderLevel >= i.QuantityRemaining Then 'low stock
                FilteredList.Add(i)
              ElseIf ReorderQueryTypeId = 0 Then 'all
                FilteredList.Add(i)
              End If
            Next
          Else  'all categories
            If SelectedCountTime = -1 Then
              ' Keeps items whose CountTime is -1 or above.
              ListFiltered = ListBase.Where(Function(x) x.CountTime >= -1) 'get all
            Else
              ListFiltered = ListBase.Where(Function(x) x.CountTime = SelectedCountTime)
            End If
            If SelectedInventoryAisle.AisleId > 0 Then
              ListFiltered = ListFiltered.Where(Function(x) x.AisleId = SelectedInventoryAisle.AisleId)
            End If

            For Each i In ListFiltered
              TotalValue += i.QuantityRemainingValue

              If ReorderQueryTypeId = 1 AndAlso i.ReorderLevel > 0 AndAlso i.ReorderLevel >= i.QuantityRemaining Then 'low stock
                FilteredList.Add(i)
              ElseIf ReorderQueryTypeId = 0 Then 'all
                FilteredList.Add(i)
              End If

            Next
          End If


          ' FormatCurrency follows the current regional settings, so under en-US a total of 1234.5
          ' shows as "Total Value: $1,234.50".
          TotalValueText = "Total Value: " & FormatCurrency(TotalValue)

          ' A new instance is assigned each time, so the setter's equality check never suppresses
          ' the notification.
          InventoryQuantityOnHandListFiltered = New ObservableCollection(Of InventoryQuantityOnHand)(FilteredList)

        End If
      Catch ex As Exception
        ErrorLog.WriteErrorLog(ex)
      End Try

    End Sub

    ''' <summary>
    ''' Lists only the categories that occur in the full item list, behind an "All Categories" entry
    ''' with id 0 that stays first because it is added before the sorted ones. Names come from
    ''' InventoryCategoriesList, so an id absent there gets a Nothing name. A Nothing full list
    ''' throws in the LINQ call, and the error is logged.
    ''' </summary>
    Private Sub GetCategoriesInUse()
      Try
        Dim newlist = New List(Of InventoryCategory)
        Dim list2 = New List(Of InventoryCategory)
        Dim item = New InventoryCategory With {.InventoryCategoryId = 0,
          .InventoryCategory1 = "All Categories"}
        list2.Add(item)
        For Each i In InventoryQuantityOnHandListAll.Select(Function(x) x.InventoryCategoryId).Distinct

          item = New InventoryCategory With {.InventoryCategoryId = i}
          item.InventoryCategory1 = (From x In InventoryCategoriesList Where x.InventoryCategoryId = i Select x.InventoryCategory1).FirstOrDefault
          newlist.Add(item)
        Next

        ' A Nothing name sorts before any other name.
        newlist.Sort(Function(xx, yy) String.Compare(xx.InventoryCategory1, yy.InventoryCategory1))

        For Each ii In newlist
          list2.Add(ii)
        Next


        InventoryCategoriesInUseList = New ObservableCollection(Of InventoryCategory)(list2)
        list2 = Nothing
      Catch ex As Exception
        ErrorLog.WriteErrorLog(ex)
      End Try
    End Sub

    ''' <summary>
    ''' Only "barcode", compared case-insensitively, does anything; a Nothing id throws and is
    ''' logged.
    ''' </summary>
    Private Sub MainButtonClicked(id As String)
      Try
        Select Case id.ToLower
          Case "barcode"
            Dim vm = Ioc.Default.GetRequiredService(Of BarcodeScannerPageViewModel)()
            ' The request type is set on the resolved scanner view model before the push message
            ' is sent.
            vm.BarcodeRequestType = BarcodeRequestType.InventoryCount
            WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.CountScanBarcodePage})
        End Select
      Catch ex As Exception
        ErrorLog.WriteErrorLog(ex)
      End Try
    End Sub

    ''' <summary>
    ''' Looks in the full list, not the filtered one; when the id is not found, item is Nothing and
    ''' is passed to SetItem as is. The editor gets a List copy of the adjust reasons.
    ''' </summary>
    Private Sub ItemSelected(id As Integer)
      Try
        Dim item = InventoryQuantityOnHandListAll.Where(Function(x) x.InventoryId = id).FirstOrDefault
        Dim nextVm = Ioc.Default.GetRequiredService(Of InventoryCountEditorPageViewModel)()
        nextVm.SetItem(item, InventoryAdjustReasons.ToList)
        WeakReferenceMessenger.Default.Send(New XamarinPushMessage() With {.PageType = XamarinPageType.InventoryCountEditorPage})

      Catch ex As Exception
        ErrorLog.WriteErrorLog(ex)
      End Try
    End Sub

#End Region

  End Class

End Namespace
