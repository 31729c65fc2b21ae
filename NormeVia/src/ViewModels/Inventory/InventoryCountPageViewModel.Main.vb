' Loads the page's data from the server through HttpClient and handles a scanned barcode.
' InitialSetup runs its steps in a fixed order. LoadItems needs InventoryItemsList and
' InventoryUnitsList already filled. The category is selected last, so the first FilterList pass
' over data runs only once items, aisle and count time are all set. BarcodeScanned reuses
' ItemSelected from the commands file to open the editor.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Threading.Tasks
Imports LormeTia
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers

Namespace ViewModels.Inventory
  Partial Public Class InventoryCountPageViewModel

    ''' <summary>
    ''' Any exception stops the remaining steps and is logged, yet the function still returns True.
    ''' </summary>
    Public Async Function InitialSetup() As Task(Of Boolean)

      Try

        InventoryItemsList = New ObservableCollection(Of LormeTia.Inventory)(Await HttpClient.GetInventoryList)
        InventoryAislesList = New ObservableCollection(Of InventoryAisle)(Await HttpClient.GetInventoryAislesList)
        ' Sentinel entries with id 0 go first; FilterList applies an aisle or category filter only
        ' for a positive id.
        InventoryAislesList.Insert(0, New InventoryAisle With {.AisleId = 0, .AisleName = "All Locations"})
        Dim list = Await HttpClient.GetInventoryCategoriesList
        InventoryCategoriesList = New ObservableCollection(Of InventoryCategory)
        InventoryCategoriesList.Add(New InventoryCategory With {.InventoryCategoryId = 0, .InventoryCategory1 = "All Categories"})
        For Each cat In list
          InventoryCategoriesList.Add(cat)
        Next

        InventorySuppliersList = New ObservableCollection(Of Supplier)(Await HttpClient.GetInventorySuppliersList)
        InventoryUnitsList = New ObservableCollection(Of InventoryUnit)(Await HttpClient.GetInventoryUnitsList)
        Await LoadInventoryAdjustReasons()

        Dim clist = New List(Of DescriptionIntegerValuePair)
        clist.Add(New DescriptionIntegerValuePair With {.Description = "Any", .Value = -1})
        clist.Add(New DescriptionIntegerValuePair With {.Description = "Monthly", .Value = 0})
        clist.Add(New DescriptionIntegerValuePair With {.Description = "Weekly", .Value = 1})
        clist.Add(New DescriptionIntegerValuePair With {.Description = "Bi-Weekly", .Value = 2})
        CountTimeList = New ObservableCollection(Of DescriptionIntegerValuePair)(clist)
        clist = Nothing
        ' Both assignments trigger FilterList. On first setup it does nothing yet because the full
        ' item list is still Nothing.
        SelectedCountTime = CountTimeList.First.Value
        SelectedInventoryAisle = InventoryAislesList.FirstOrDefault()
        Await LoadItems()

        Dim allText = "All"
        Dim lowStockText = "Low Stock"

        SetReorderQueryCombo(allText, lowStockText)

        GetCategoriesInUse()
        SelectedInventoryCategory = InventoryCategoriesList.FirstOrDefault()

      Catch ex As Exception
        ErrorLog.WriteErrorLog(ex)
      End Try

      Return True

    End Function

    ''' <summary>
    ''' A failed fetch is logged and leaves InventoryAdjustReasons as it was, since the assignment
    ''' is never reached.
    ''' </summary>
    Private Async Function LoadInventoryAdjustReasons() As Task
      Try
        Dim list = Await HttpClient.GetInventoryAdjustReasons()
        InventoryAdjustReasons = New ObservableCollection(Of InventoryAdjustReason)(list)
        InventoryAdjustReasons.Insert(0, New InventoryAdjustReason With {.InventoryAdjustReasonId = 0, .InventoryAdjustReason1 = "Unlisted"})
      Catch ex As Exception
        ErrorLog.WriteErrorLog(ex)
      End Try
    End Function

    ''' <summary>
    ''' Replaces the full list, resets each item's physical counts to zero and fills in its unit
    ''' names. It does not call FilterList, so the displayed list refreshes only when a selection or
    ''' the search text next changes.
    ''' </summary>
    Public Async Function LoadItems() As Task
      Try
        Dim monthlyText = "Monthly"
        Dim weeklyText = "Weekly"
        Dim biWeeklyText = "Bi-Weekly"

        Dim list = Await HttpClient.GetInventoryQuantityOnHandList
        InventoryQuantityOnHandListAll = New ObservableCollection(Of InventoryQuantityOnHand)(list)
        For Each i In InventoryQuantityOnHandListAll
          ' unitId is 0 when the item is not in InventoryItemsList. When no unit matches,
          ' FirstOrDefault returns Nothing and the property access throws, which ends the loop and
          ' leaves later items unprocessed.
          Dim unitId = (From x In InventoryItemsList Where x.InventoryId = i.InventoryId Select x.InventoryUnitId).FirstOrDefault
          i.ResetToZero = False
          i.PhysicalCountUnit = 0.0
          i.PhysicalCountPack = 0.0
          i.PhysicalCountCase = 0.0
          i.PhysicalCountUnitName = InventoryUnitsList.FirstOrDefault(Function(x) x.InventoryUnitId = unitId).InventoryUnit1
          i.PhysicalCountPackName = InventoryUnitsList.FirstOrDefault(Function(x) x.InventoryUnitId = unitId).PackDescription
          i.PhysicalCountCaseName = InventoryUnitsList.FirstOrDefault(Function(x) x.InventoryUnitId = unitId).CaseDescription
          ' CountTime values other than 0, 1 and 2 leave CountTimeText unchanged.
          Select Case i.CountTime
            Case 0 : i.CountTimeText = monthlyText
            Case 1 : i.CountTimeText = weeklyText
            Case 2 : i.CountTimeText = biWeeklyText
          End Select
        Next
      Catch ex As Exception
        ErrorLog.WriteErrorLog(ex)
      End Try
    End Function

    ''' <summary>
    ''' The SKU is resolved on the server. On a match the scanner page is popped before ItemSelected
    ''' pushes the editor, and ItemSelected then finds the item in the local full list by
    ''' InventoryId.
    ''' </summary>
    Public Async Function BarcodeScanned(barcode As String) As Task
      Try
        Dim item = Await HttpClient.InventoryItemFromSku(barcode)
        If Not item Is Nothing Then
          WeakReferenceMessenger.Default.Send(New XamarinPopAsyncMessage())
          ItemSelected(item.InventoryId)
        Else
          WeakReferenceMessenger.Default.Send(New XamarinSnackBarMessage With {.Text = "Barcode not found: " & barcode,
          .TextColor = "white",
          .BackgroundColor = "red"})
        End If

      Catch ex As Exception
        ErrorLog.WriteErrorLog(ex)
      End Try


    End Function

  End Class

End Namespace
