' Decides whether a discount on the current order is made of more than one menu assignment and, if
' so, works out its amount from the items on all guest checks. It also totals the quantity already
' discounted and checks a discount's weekday, date and time window. Three methods first find the
' discount by its current GUID in DiscountsCurrentList. The multi-part path then reads
' Dataservice.DiscountAssignments and writes CurrentDiscountAmount and
' CurrentDiscountItemTaxRateId back onto the matching entries. Each method logs any exception and
' returns False or 0.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.OrderEntry
Imports Microsoft.VisualBasic
Imports PosExtensions
Imports PosExtensions.Utilities

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel : Inherits BaseViewModel

#Region "Properties"

#Region "Collections for Multi-Part Discounts"

#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' More than one assignment with the discount's DiscountId marks it as multi-part. An unknown
    ''' GUID leaves CurrentDiscount as Nothing, so the lambda throws and the catch returns False.
    ''' </summary>
    Private Function IsMultiPartDiscount(currentDiscountGUID As String) As Boolean

        Try

            Dim CurrentDiscount As Discount = DiscountsCurrentList.Where(Function(x) x.CurrentDiscountGuid = currentDiscountGUID).FirstOrDefault()
            Dim NumberOfDiscountAssignments As Integer = Dataservice.DiscountAssignments.Where(Function(x) x.DiscountId = CurrentDiscount.DiscountId).Count()

            If NumberOfDiscountAssignments > 1 Then

                ' The search result is discarded, so True comes back even when no qualifying items
                ' were found and no amount was set.
                FindMultiPartDiscountOnCurrentOrder(currentDiscountGUID)
                Return True

            Else

                Return False

            End If

        Catch ex As Exception

            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Walks each assignment of the discount, finds its item's lines on every guest check, and
    ''' keeps the smallest undiscounted quantity, capped at ItemsPerTicket, as MaxCount. It then
    ''' applies the amount for each stored item. Returns False as soon as one part cannot be met.
    ''' </summary>
    Private Function FindMultiPartDiscountOnCurrentOrder(currentDiscountGUID As String) As Boolean

        Try

            Dim CurrentDiscount As Discount = DiscountsCurrentList.Where(Function(d) d.CurrentDiscountGuid = currentDiscountGUID).FirstOrDefault()
            Dim CurrentDiscountAssignment As IEnumerable(Of DiscountAssignment) = Dataservice.DiscountAssignments.Where(Function(d) d.DiscountId = CurrentDiscount.DiscountId)

            Dim MenuItemGuid As String = String.Empty
            Dim TempCount As Integer = 0
            Dim MaxCount As Integer = 0
            ' Each array has slots 0 to 100, indexed by x. Slot 0 is never written because x is
            ' incremented before use, and slots that are not filled stay Nothing.
            Dim ItemGuids(100) As String
            Dim ItemCounts(100) As Integer
            Dim x As Integer = 0
            For Each DiscountAssign As DiscountAssignment In CurrentDiscountAssignment
                x += 1
                MenuItemGuid = MenuAssignmentExistsGetGuid(DiscountAssign)
                ' MaxCount starts at ItemsPerTicket on the first assignment, so after the loop it
                ' holds the smallest count across all assignments' items.
                If x = 1 Then MaxCount = CurrentDiscount.ItemsPerTicket.GetValueOrDefault()
                If (DiscountAssign.Mandatory = True) Then
                    ' An assignment whose menu item is not found ends the search with False before
                    ' any amount is applied.
                    If (MenuItemGuid = String.Empty) Then
                        Return False
                    Else
                        ' Only the first matching line on each check is read. An item that is on
                        ' no check leaves MaxCount and the slots unchanged.
                        For Each Gcheck As GuestCheck In GuestCheckList
                            Dim MenuItems As IEnumerable(Of TicketDetail) = Gcheck.OrderItems.Where(Function(l) l.OrderItemGuid = MenuItemGuid)
                            If MenuItems.Count > 0 Then
                                'Found Item
                                Dim CountTest As Double? = MenuItems.FirstOrDefault().Qty - MenuItems.FirstOrDefault().DiscountQty
                                ' A line with less than one undiscounted unit, for example Qty 2
                                ' with DiscountQty 2, stops the whole search.
                                If CountTest < 1 Then
                                    Return False
                                End If
                                TempCount = MenuItems.FirstOrDefault().Qty - MenuItems.FirstOrDefault().DiscountQty
                                'Check against Current Discount Count
                                If TempCount > CurrentDiscount.ItemsPerTicket Then
                                    TempCount = CurrentDiscount.ItemsPerTicket.GetValueOrDefault()
                                End If
                                ' Example: with ItemsPerTicket 3, a part with 5 free units is
                                ' capped at 3, so MaxCount is 3. A later part with 2 free units
                                ' lowers MaxCount to 2.
                                If MaxCount > TempCount Then
                                    MaxCount = TempCount
                                End If
                                ItemGuids(x) = MenuItemGuid
                                ' This stores the running minimum at that point. The apply step
                                ' below never reads ItemCounts.
                                ItemCounts(x) = MaxCount
                            End If
                        Next
                    End If
                Else
                    If (MenuItemGuid = String.Empty) Then
                        Return False
                    Else
                        If (MenuItemGuid <> String.Empty) Then
                            ' This branch advances x a second time, so its item is stored one slot
                            ' further on. The apply loop scans every slot and skips only the empty
                            ' ones.
                            x += 1
                            For Each Gcheck As GuestCheck In GuestCheckList
                                ' This branch matches lines on the assignment's own MenuItemGuid
                                ' rather than on the resolved MenuItemGuid.
                                Dim MenuItems As IEnumerable(Of TicketDetail) = Gcheck.OrderItems.Where(Function(l) l.OrderItemGuid = DiscountAssign.MenuItemGuid)
                                If MenuItems.Count > 0 Then
                                    'Found Item
                                    Dim CountTest As Double? = MenuItems.FirstOrDefault().Qty - MenuItems.FirstOrDefault().DiscountQty
                                    If CountTest < 1 Then
                                        Return False
                                    End If
                                    TempCount = MenuItems.FirstOrDefault().Qty - MenuItems.FirstOrDefault().DiscountQty
                                    'Check against Current Discount Count
                                    If TempCount > CurrentDiscount.ItemsPerTicket Then
                                        TempCount = CurrentDiscount.ItemsPerTicket
                                    End If
                                    If MaxCount > TempCount Then
                                        MaxCount = TempCount
                                    End If
                                    ItemGuids(x) = MenuItemGuid
                                    ItemCounts(x) = MaxCount
                                End If
                            Next
                        End If
                    End If

                End If
            Next

            'Apply
            If MaxCount > 0 Then
                ' In Visual Basic, a Nothing string compares equal to String.Empty, so slots that
                ' were never filled are skipped.
                For Ix As Integer = 0 To 100
                    If ItemGuids(Ix) <> String.Empty Then
                        ' A Calculation of 0 means a fixed Amount for each unit. Any other value
                        ' is treated as a percentage of the item's price.
                        If CurrentDiscount.Calculation = 0 Then
                            'Whole Discount
                            For Each Disc As Discount In _DiscountsCurrentList
                                If Disc.CurrentDiscountGuid = currentDiscountGUID Then
                                    ' The amount is assigned, not added, so every stored slot
                                    ' writes the same value. For example, Amount 1.50 times
                                    ' MaxCount 2 gives 3.00. The tax rate id from the last stored
                                    ' slot is the one kept.
                                    Disc.CurrentDiscountAmount = CurrentDiscount.Amount * MaxCount
                                    Disc.CurrentDiscountItemTaxRateId = Me.OrderItemTaxRateIDFromOrderItemGuid(ItemGuids(Ix))
                                End If
                            Next
                        Else
                            'Percent Discount
                            Dim CurrentPcntAmount As Double = 0
                            ' The percent amount uses MaxCount, the allowed count across all
                            ' parts. For example, MaxCount 2 at price 5.00 with Amount 10 gives
                            ' 2 * 5.00 * 10 * 0.01 = 1.00, added once for each stored item.
                            CurrentPcntAmount = (MaxCount * Me.OrderItemPriceEachFromOrderItemGuid(ItemGuids(Ix))) * CurrentDiscount.Amount * 0.01
                            For Each Disc As Discount In _DiscountsCurrentList
                                If Disc.CurrentDiscountGuid = currentDiscountGUID Then
                                    ' The amount is added to whatever CurrentDiscountAmount
                                    ' already held, so that starting value is kept in the total.
                                    Disc.CurrentDiscountAmount += CurrentPcntAmount
                                    Disc.CurrentDiscountItemTaxRateId = Me.OrderItemTaxRateIDFromOrderItemGuid(ItemGuids(Ix))
                                End If
                            Next
                        End If
                    End If
                Next
            End If

            ' Also reached when MaxCount ended at 0 and nothing was applied.
            Return True

        Catch ex As Exception

            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Sums DiscountQty over the order lines on all guest checks whose DiscountId equals the
    ''' discount's. For example, lines with 1 and 2 give 3. An unknown GUID throws inside the loop
    ''' and yields 0.
    ''' </summary>
    Private Function GetExistingDiscountsApplied(currentDiscountGUID As String) As Integer

        Try

            Dim CurrentQuantity As Integer = 0
            Dim CurrentDiscount As Discount = DiscountsCurrentList.Where(Function(x) x.CurrentDiscountGuid = currentDiscountGUID).FirstOrDefault()

            For Each GuestCheck As GuestCheck In GuestCheckList
                For Each MenuItem As TicketDetail In GuestCheck.OrderItems
                    If MenuItem.DiscountId = CurrentDiscount.DiscountId Then
                        CurrentQuantity = CurrentQuantity + MenuItem.DiscountQty
                    End If
                Next
            Next

            Return CurrentQuantity

        Catch ex As Exception

            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 0

        End Try

    End Function

    Private Function DiscountIsValidNow(discount As Discount) As Boolean

        Try

#Region "Validate Discount"

            ' The checks run in order: weekday, then calendar dates, then time of day. The first
            ' one that fails returns False.
            With discount

                'Check Day of week Valid
                Dim CurDate As Date = DateAndTime.Now.ToShortDateString
                ' Converting to a short date string and back drops the time of day, so the dates
                ' are compared by calendar day. A missing StartDate or EndDate makes .Value throw,
                ' and the catch returns False.
                Dim StartDate As Date = .StartDate.Value.ToShortDateString
                Dim EndDate As Date = .EndDate.Value.ToShortDateString

                ' Weekday counts Sunday as 1 through Saturday as 7, which maps to the flags Day1
                ' to Day7.
                If DateAndTime.Weekday(DateAndTime.Now, FirstDayOfWeek.Sunday) = 1 Then
                    If Not .Day1 Then
                        Return False
                    End If
                ElseIf DateAndTime.Weekday(DateAndTime.Now, FirstDayOfWeek.Sunday) = 2 Then
                    If Not .Day2 Then
                        Return False
                    End If
                ElseIf DateAndTime.Weekday(DateAndTime.Now, FirstDayOfWeek.Sunday) = 3 Then
                    If Not .Day3 Then
                        Return False
                    End If
                ElseIf DateAndTime.Weekday(DateAndTime.Now, FirstDayOfWeek.Sunday) = 4 Then
                    If Not .Day4 Then
                        Return False
                    End If
                ElseIf DateAndTime.Weekday(DateAndTime.Now, FirstDayOfWeek.Sunday) = 5 Then
                    If Not .Day5 Then
                        Return False
                    End If
                ElseIf DateAndTime.Weekday(DateAndTime.Now, FirstDayOfWeek.Sunday) = 6 Then
                    If Not .Day6 Then
                        Return False
                    End If
                ElseIf DateAndTime.Weekday(DateAndTime.Now, FirstDayOfWeek.Sunday) = 7 Then
                    If Not .Day7 Then
                        Return False
                    End If
                End If

                'Check if Current Date is within discount times
                If StartDate <> EndDate Then
                    ' This check only runs when StartDate and EndDate differ. A discount that
                    ' starts and ends on the same day skips the date check entirely.
                    If CurDate < StartDate Then
                        Return False
                    ElseIf CurDate > EndDate Then
                        Return False
                    End If
                End If

                'Check if Current Time is within discount times
                If .StartTime <> .EndTime Then
                    ' This runs only when StartTime and EndTime differ, so equal times allow any
                    ' hour. The range itself is tested with TimeSpanOn and TimeSpanOff.
                    If MiscUtilities.IsInTimeRange(.TimeSpanOn, .TimeSpanOff) Then
                    Else
                        Return False
                    End If
                End If

            End With

#End Region

            Return True

        Catch ex As Exception

            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return False

        End Try

    End Function

#End Region

End Class
End Namespace
