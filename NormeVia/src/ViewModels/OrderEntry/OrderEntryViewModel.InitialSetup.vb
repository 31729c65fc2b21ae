Imports System.Collections.ObjectModel
Imports System.Collections.Concurrent
Imports LormeTia
Imports Xamarin.Forms
Imports NormeVia.ViewModels.OrderEntry
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits ViewModels.Base.BaseViewModel
    ''' <summary>
    ''' Starting state of the screen: quantity buttons are enabled and the order action buttons are
    ''' disabled. CurrentOrderInfo is given an empty Ticket so code that reads it finds an object
    ''' rather than Nothing.
    ''' </summary>
    Private Sub InitializeProperties()

        Try
            'main screen toolbar
            PrintReceiptButtonPathFill = "White"
            PrintReceiptButtonText = TT_NORECEIPT
            SelectedBarRecipe = New BarRecipe
            PrintReceiptButtonPathFill = "White"
            LoyaltyCardForeground = "White"

            'orderentry page
            BDGuestCheckColumn = 1
            BDGuestCheckColumnSpan = 6
            ' An even split starts at two orders, the smallest split that divides a check.
            SplitEvenOrderCount = 2
            RetailSearchFilterText = String.Empty
            RetailLastBarcodeScanned = "...."
            RetailSearchByNameSelected = True
            QuantityAddButtonsEnabled = True
            QuantityDeductButtonsEnabled = True
            RemoveItemButtonEnabled = False
            RecallButtonEnabled = False
            CompOrderButtonEnabled = False
            SubmitButtonEnabled = False
            TimeButtonEnabled = False
            HoldAllButtonEnabled = False
            CashButtonEnabled = False
            CreditButtonEnabled = False
            SettleButtonEnabled = False
            DiscountButtonEnabled = False
            SearchRegularMenuSelected = True
            OrderTotalVisible = False
            CurrentOrderInfo = New Ticket
            ShowFunctionButtons()

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False if creating or registering any collection throws; collections assigned before
    ''' the failure keep their new instances.
    ''' </summary>
    Private Function InitializeCollections() As Boolean
        Try
            GuestCheckList = New ObservableCollection(Of GuestCheck)
            GuestCheckList2 = New ObservableCollection(Of GuestCheck)
            GuestCheckList3 = New ObservableCollection(Of GuestCheck)
            GuestCheckList4 = New ObservableCollection(Of GuestCheck)
            GuestCheckList5 = New ObservableCollection(Of GuestCheck)
            DiscountsCurrentList = New ObservableCollection(Of Discount)

#Region "Map Collection Changed"
            ' Each collection is registered with Xamarin.Forms so binding updates made from other
            ' threads go through ObservableCollectionCallback. The context is Nothing because the
            ' callback locks on the collection itself. Assigning a new instance to one of these
            ' properties later would leave the new instance unregistered.
            BindingBase.EnableCollectionSynchronization(GuestCheckList, Nothing, New CollectionSynchronizationCallback(AddressOf ObservableCollectionCallback))
            BindingBase.EnableCollectionSynchronization(GuestCheckList2, Nothing, New CollectionSynchronizationCallback(AddressOf ObservableCollectionCallback))
            BindingBase.EnableCollectionSynchronization(GuestCheckList3, Nothing, New CollectionSynchronizationCallback(AddressOf ObservableCollectionCallback))
            BindingBase.EnableCollectionSynchronization(GuestCheckList4, Nothing, New CollectionSynchronizationCallback(AddressOf ObservableCollectionCallback))
            BindingBase.EnableCollectionSynchronization(GuestCheckList5, Nothing, New CollectionSynchronizationCallback(AddressOf ObservableCollectionCallback))
            BindingBase.EnableCollectionSynchronization(DiscountsCurrentList, Nothing, New CollectionSynchronizationCallback(AddressOf ObservableCollectionCallback))
#End Region
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ' Add the lock statement to make sure that the underlying collection
    ' is accessed by one thread at a time. 
    ' The following is very important if unsynchronized access to the collection
    ' is allowed and the underlying collection is a list.
    ' 
    ' Use the ObservableCollectionCallback as a callback method by using the following line of code:
    ' BindingBase.EnableCollectionSynchronization(yourCollection, Nothing, New CollectionSynchronizationCallback(AddressOf ObservableCollectionCallback))
    Private Sub ObservableCollectionCallback _
       (ByVal collection As System.Collections.IEnumerable,
        ByVal context As Object,
        ByVal accessMethod As Action,
        ByVal writeAccess As Boolean)

        Try
            ' `lock` ensures that only one thread access the collection at a time
            SyncLock collection
                ' Execute the Action accessMethod that will hold the code
                ' that manipulate the ObservableCollection
                If accessMethod IsNot Nothing Then
                    ' An exception thrown by accessMethod is logged here and does not reach the
                    ' binding engine.
                    accessMethod()
                End If
            End SyncLock
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub


End Class
End Namespace
