Imports System.Collections.ObjectModel
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports LormeTia
Imports NormeVia
Imports NormeVia.ViewModels.OrderEntry

''' <summary>
''' The order entry screen with the store it reads, and no server: tax rate 1 charges 8% and 2%,
''' rate 2 charges 5% from a minimum of 10; order type 1 adds taxes on top and charges takeout
''' containers. The store is the one LoginPadTests hands to Ioc.Default (once per process).
''' </summary>
Public Module OrderEntryStore

    Private ReadOnly Store As New Lazy(Of IRepository)(
        Function()
            ' Runs LoginPadTests' own setup of Ioc.Default, which may be given services only once.
            Call New LoginPadTests().Digits_MakeAStarredPinOfAtMostSeven().Wait()
            Dim repo = Ioc.Default.GetRequiredService(Of IRepository)
            repo.Taxes = New List(Of Tax) From {
                New Tax With {.TaxRateId = 1, .Tax1Value = 0.08, .Tax2Value = 0.02},
                New Tax With {.TaxRateId = 2, .Tax1Value = 0.05, .Tax1Minimum = 10}}
            repo.OrderTypes = New List(Of OrderType) From {OrderTypeOne}
            repo.AppTheme = New AppTheme With {.AppThemeDark = "Black"}
            repo.CurrentUser = New User With {.UserId = 5, .CurrentPermission = New Permission With {.AllowManualDiscounts = True}}
            Return repo
        End Function)

    Public ReadOnly OrderTypeOne As New OrderType With {.OrderTypeId = 1, .BarMenuTaxIncluded = False, .ChargeTakeoutContainers = True}

    ''' <summary>An order line at tax rate 1 of the given quantity and price, with per-unit modifier prices.</summary>
    Public Function Line(qty As Double, price As Double, ParamArray modifierPrices As Double()) As TicketDetail
        Dim item As New TicketDetail With {.Qty = qty, .PriceEach = price, .TaxRateId = 1S, .ItemStatusID = Enums.eItemStatusID.NewItem,
            .ItemType = Enums.eItemTypeId.RegularItem, .OrderItemGuid = Guid.NewGuid.ToString,
            .Modifiers = New ObservableCollection(Of TicketDetail)}
        For Each modifierPrice In modifierPrices
            item.Modifiers.Add(New TicketDetail With {.Qty = qty, .PriceEach = modifierPrice, .ItemType = Enums.eItemTypeId.RegularModifier})
        Next
        Return item
    End Function

    ''' <summary>
    ''' The screen with an order of type 1 whose guest checks hold the given lines (one check per
    ''' array), its totals worked out as after a quantity change on the first line.
    ''' </summary>
    Public Function Screen(ParamArray checks As TicketDetail()()) As OrderEntryViewModel
        Dim unused = Store.Value
        Dim entry As New OrderEntryViewModel With {
            .CurrentOrderInfo = New Ticket With {.OrderTypeId = 1, .OrderType = OrderTypeOne, .Guests = checks.Length, .CurrentGuestId = 1},
            .GuestCheckList = New ObservableCollection(Of GuestCheck),
            .GuestCheckList2 = New ObservableCollection(Of GuestCheck),
            .DiscountsCurrentList = New ObservableCollection(Of Discount),
            .NumberPadInputLimit = 10}
        For guest = 1 To checks.Length
            Dim check As New GuestCheck With {.GuestID = guest, .GuestName = "GUEST " & guest}
            For Each item In checks(guest - 1)
                item.GuestId = guest
                check.OrderItems.Add(item)
            Next
            entry.GuestCheckList.Add(check)
        Next
        entry.SelectedOrderItem = checks(0)(0)
        entry.UpdateQuantity()
        Return entry
    End Function

End Module
