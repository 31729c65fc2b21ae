Imports SettingsHelpers

Imports System.Collections.ObjectModel
Imports LormeTia

Imports CommunityToolkit.Mvvm.Input

Imports System.Linq
Imports Syncfusion.SfPopupLayout.XForms


Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    'NOTE NOTE: This needs to be called AFTER the cart builds itself since its based on CombinedOrderItems.
    Private Async Function DisplayRemainingQuantity() As Task
        Try
            ' FirstOrDefault gives 0 when no category matches the selected id, so an unknown
            ' category updates the bar items.
            If Me.MenuCategories.Where(Function(x) x.MenuCategoryId = Me.SelectedMenuCategoryId).Select(Function(x) x.MenuTypeId).FirstOrDefault = 1 Then
                For Each menu In Me.RegularMenuSelected
                    If menu.Recipe.Count = 1 Then
                        ' One request per single-ingredient item, awaited in turn, so a long menu
                        ' costs one round trip per item.
                        Dim recipeQuantity As Double = Await Me.HttpClient.GetInventoryItemQuantityRemaining(menu.Recipe.First.InventoryId.Value)

                        ' Math.Floor drops any partial portion, so 10 / 4 = 2.5 shows 2 and
                        ' 11 / 4 = 2.75 shows 2. A recipe quantity of
                        ' zero gives Infinity, which CInt cannot convert. The exception ends the
                        ' loop, so later items keep their old text.
                        menu.QuantityInStockDisplay = CInt(Math.Floor(recipeQuantity / menu.Recipe.First.Quantity.Value)) & " " & TT_INSTOCK

                    Else
                        menu.QuantityInStockDisplay = String.Empty 'Don't display for items with more than 1 ingredient.
                    End If
                Next
            Else
                For Each menu In Me.BarMenuSelected
                    If menu.Recipe.Count = 1 Then
                        Dim recipeQuantity As Double = Await Me.HttpClient.GetInventoryItemQuantityRemaining(menu.Recipe.First.InventoryId.Value)

                        menu.QuantityInStockDisplay = CInt(Math.Floor(recipeQuantity / menu.Recipe.First.Quantity.Value)) & " " & TT_INSTOCK

                    Else
                        menu.QuantityInStockDisplay = String.Empty 'Don't display for items with more than 1 ingredient.
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    'Changes the name of the guest
    Private Async Function ChangeGuestName(guestId As Integer) As Task(Of Boolean)
        Try
            ' DefaultIfEmpty("") gives an empty name instead of Nothing when the guest is not in
            ' the list.
            Dim currentGuestName As String = Me.GuestCheckList.Where(Function(x) x.GuestId = guestId).Select(Function(x) x.GuestName).DefaultIfEmpty("").FirstOrDefault

            ShowKeyboard(LormeTia.Enums.eOnScreenKeyboardType.AddGuestName, "ADD A NAME FOR GUEST " & guestId, 20, "", currentGuestName, guestId, False)

            'This line refreshes the screen and highlights the current guest.
            Await (Me.MenuCategorySelected(Me.SelectedMenuCategoryId))

            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function


    'Submit button clicked to toggle
    <RelayCommand(CanExecute:=NameOf(SubmitButtonCommandCanExecute))>
    Public Async Function SubmitButtonClicked(ByVal id As String) As Task
        ' Disabling the button stops a second submit while ApplyDiscount is still awaited.
        Me.EnableSubmitButtonRelay = False

        Await ApplyDiscount(id)


        Me.EnableSubmitButtonRelay = True

    End Function

#Region "Automatic Discounts"


    'Primarily only gets called when an order is recalled.
    'NOTE: When the system call is made for "LoadAutomaticDiscounts" you need to set Time to 11:59:59 or it DOESN'T pick up that information correctly.
    Private Async Function LoadAutomaticDiscounts(isRecallOrder As Boolean) As Task
        Try
            Dim discountsList As New List(Of Discount)

            'On recall, need to remove discounts on TicketDetail object so it'll calculate totals correctly.
            Dim DiscountsOnTicketItem As New List(Of Integer)
            ' Ids are recorded before the fields are cleared, because they are needed below to
            ' rebuild the discount list. The same id can be recorded once per discounted item.
            If isRecallOrder Then

                For Each checkItem In Me.GuestCheckList
                    For Each ticketItem In checkItem.OrderItems.Where(Function(x) x.PreTaxDiscountAmount > 0)
                        DiscountsOnTicketItem.Add(ticketItem.PreTaxDiscountId)
                        ticketItem.PreTaxDiscountId = 0
                        ticketItem.PreTaxDiscountAmount = 0
                        ticketItem.PreTaxDiscountCount = 0
                        ticketItem.PreTaxDiscountCalculation = 0
                        ticketItem.PreTaxDiscountUserId = 0
                        ticketItem.PreTaxDiscountName = String.Empty
                    Next
                Next

            End If


            'Lets other code know that Automatic Discounts were applied.
            Me.AutomaticDiscountsApplied = True


            'Looks for discount(s) that applies across the entire order such as happy hour.
            'This needs to be handled as a one and done... this way you can add other discounts that applies to a specific item 
            '   and not have the Auto Discount get added to the list for every single thing pressed afterwards.
            'When a second discount tries to apply, there's a check in the Load Automatic Discounts function to see if it already on the list of available
            'discounts. If so, it won't added again.

            'Checks the list of all discounts for discounts that are automatic and are enabled.
            For Each discount In DiscountsAllList.Where(Function(x) Not x.Disable.Value AndAlso x.Automatic.Value)

                'Check that it is not already on the list (can happen on recalled order where there are multiple itemized checks with All Items such as a Happy Hours discount or Total Dollar discount).
                If DiscountAlreadyOnList(discount.DiscountId, discountsList) Then
                    Continue For
                End If


                'Generate unique id for this discount.
                discount.CurrentDiscountGuid = Guid.NewGuid.ToString

                discountsList.Add(discount)
            Next

            'THIS CODE ADDED SO ONE-TIME 20% DISCOUNT IS DISPLAYED. HOWEVER THIS IS A BIT OF A HACK SOLUTION 
            'This is very confusing but.. above I'm filling in the discount table details that was used to calculate the order... same name, id etc.
            'When recalling this only exists in the TicketDetail.. so this is what is done below to add it. The problem is the French is inferred from the discount
            'table and Amounts and percentages can change. However the final amount and discount is correct on the ticket detail object so that's why its pulled from there.
            'To keep code simple on DiscountOneTimePercentage we need to pass something to the function.. that something is pulled from the discount table like above 
            'If the value is ever read, hopefully its not for the ticket detail discount. But I put an 8 8 error code in the name so I can see if it gets hit.

            'But did some testing and if the Total Dollar Promo is used before the recall then the new code gets called during prepay/tip/pay and the totals were added premature.
            'IF THERE ARE PROBLEMS, ONLY POSSIBLY BECAUSE THE CALL IS DONE TOO EARLY AND A RECALLDISCOUNT SHOULD BE CHECKED OR something before it gets called and skipped there.
            'Normally its kicked off before SubmitButtonClicked is called. But in both places the same check is done. If problems we can check both on RecallOrder and SubmitButtonClicked. 

            For Each item In DiscountsOnTicketItem
                ' This skips ids already added as automatic discounts or earlier in this loop, so
                ' each discount id appears in the list once.
                If DiscountAlreadyOnList(item, discountsList) Then
                    Continue For
                Else
                    Dim disc As LormeTia.Discount
                    ' Id 88888 is rebuilt from the discounts log amount rather than looked up in
                    ' DiscountsAllList.
                    If item = 88888 Then
                        disc = Me.DiscountOneTimePercentage(Await (DiscountOneTimePercentageAmount()))
                    Else
                        ' If no entry in DiscountsAllList has this id, disc is Nothing and the
                        ' id is skipped.
                        disc = DiscountsAllList.Where(Function(x) x.DiscountId = item).FirstOrDefault
                    End If
                    If disc IsNot Nothing Then
                        disc.CurrentDiscountGuid = Guid.NewGuid.ToString
                        discountsList.Add(disc)
                    End If
                End If
            Next

            ' A new collection is assigned rather than the old one being edited, so bindings see a
            ' single change.
            Me.DiscountsCurrentList = New ObservableCollection(Of Discount)(discountsList)
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try

    End Function


    'Gets the total amount of the one-time percentage discount logged for the current order.
    Private Async Function DiscountOneTimePercentageAmount() As Task(Of Double)
        Try
            ' GetValueOrDefault passes 0 when the current order has no OrderId.
            Dim discountsLog As IEnumerable(Of DiscountsLog) = Await Me.HttpClient.GetDiscountsLog(Me.CurrentOrderInfo.OrderId.GetValueOrDefault)

            ' Only the first log entry with id 88888 is used. It returns 0 when there is none.
            Return discountsLog.Where(Function(x) x.DiscountId.Value = 88888).Select(Function(x) x.TotalAmount.Value).DefaultIfEmpty(0).FirstOrDefault
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            ' A failed request also gives 0, so the rebuilt one-time discount then has a zero
            ' amount.
            Return 0
        End Try

    End Function
#End Region

End Class
End Namespace
