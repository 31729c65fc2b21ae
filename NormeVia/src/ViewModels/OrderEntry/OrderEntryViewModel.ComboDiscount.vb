' Adds a combo discount to the current guest's order as a negative-priced ticket line, shows a
' popup with a transparent overlay, and reports whether any order items exist. The discount line
' goes into the GuestCheck in GuestCheckList whose GuestID matches
' CurrentOrderInfo.CurrentGuestId, or into a new check appended to that list when none matches.
' Each method logs exceptions through ErrorLog instead of rethrowing them.
Imports System.Collections.ObjectModel
Imports LormeTia
Imports LormeTia.Enums
Imports NormeVia.ViewModels.Base
Imports SettingsHelpers
Imports Syncfusion.XForms.PopupLayout

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits BaseViewModel


    ''' <summary>
    ''' Amount is passed positive and negated for the three price fields, so an Amount of 2.5 yields
    ''' PriceEach, PriceTotal and OriginalPrice of -2.5. Qty is fixed at 1, so the total equals the
    ''' each price.
    ''' </summary>
    Private Sub InsertComboDiscount(ComboName As String, Amount As Double)
        Try
            Dim comboDiscountQty As New TicketDetail() With {.ItemNameLength = itemNameLength, .AppThemeDark = Dataservice.AppTheme.AppThemeDark.ToString}
            comboDiscountQty.Qty = 1
            comboDiscountQty.ItemStatusID = eItemStatusID.ComboDiscountItem
            comboDiscountQty.ItemName = ComboName
            comboDiscountQty.PriceTotal = Amount * (-1)
            comboDiscountQty.PriceEach = Amount * (-1)
            comboDiscountQty.OriginalPrice = Amount * (-1)
            comboDiscountQty.ItemId = 0 'This will be filled in by the RSS Management.
            comboDiscountQty.ItemType = eItemTypeId.comboDiscount
            comboDiscountQty.TaxRateId = 1 'Set to one, as RSS Management will take care of it
            comboDiscountQty.Modifiers = New ObservableCollection(Of TicketDetail)
            comboDiscountQty.HoldTime = Microsoft.VisualBasic.DateAndTime.Now
            With comboDiscountQty
                ' A fresh Guid string gives every discount line its own identity, even when the
                ' same combo is added twice.
                .OrderItemGuid = Guid.NewGuid.ToString
                .PrepPrinterString = "0000000000"
                .LabelPrinterString = "00000"
            End With
            ' The line is added to the current guest's existing GuestCheck; a new GuestCheck is
            ' created only when the guest has none in the list.
            For Each existingGC As GuestCheck In GuestCheckList
                If existingGC.GuestID = CurrentOrderInfo.CurrentGuestId Then
                    existingGC.OrderItems.Add(comboDiscountQty)
                    ' Returning after the first matching check adds the line only once and skips
                    ' creating a new check.
                    Return
                End If
            Next
            Dim newGC As New GuestCheck
            newGC.GuestID = CurrentOrderInfo.CurrentGuestId
            newGC.OrderItems.Add(comboDiscountQty)
            GuestCheckList.Add(newGC)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The overlay mode is set before Show is called. A failure is logged rather than surfaced to
    ''' the caller.
    ''' </summary>
    Private Function DisplayAlert(popupLayout As SfPopupLayout)
        Try
            popupLayout.OverlayMode = OverlayMode.Transparent
            popupLayout.Show(False)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


    Public Function OrderItemsExist() As Boolean
        Try
            ' Items are counted across all guest checks. Any exception yields False, so callers
            ' treat a failure as no items.
            Return GuestCheckOrderItemsCount(GuestCheckList) > 0

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function
End Class
End Namespace
