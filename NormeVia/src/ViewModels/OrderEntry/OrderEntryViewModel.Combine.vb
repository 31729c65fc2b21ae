' Opens the combine-orders view for one order and rebuilds its guest check as the user toggles
' other tickets to merge. ShowCombineOrder starts the order, sets isCombineOrder, loads
' CombineOrdersList and shows the panel. CombineOrderButtonClicked flips one ticket's selection,
' clears GuestCheckList, passes the current order's id and then each selected ticket's id to
' RecallOrderToCombine, and recomputes totals. Both log exceptions instead of rethrowing them.
Imports LormeTia
Imports NormeVia.Enums
Imports NormeVia.ViewModels.Base
Imports HttpClientAPI
Imports SettingsHelpers
Imports Syncfusion.SfPopupLayout.XForms
Imports Xamarin.Forms

Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel : Inherits BaseViewModel


#Region " Combine Orders"

        Public Async Function ShowCombineOrder(orderId As Integer) As Task
            Try

                HideAllPrompts()
                ' Every argument except OrderId is zero or False.
                Dim oStartOrderArgs As New StartOrderArgs With {.OrderTypeId = 0, .OrderId = orderId, .CustomerDetailsId = 0, .DeliveryZoneId = 0, .SeatingChartID = 0, .GuestCount = 0, .IsReorder = False, .TaxExemptCustomer = False, .LoyaltyCardId = 0}
                Await StartOrder(oStartOrderArgs, False)

                isCombineOrder = True
                Await GetCombineOrdersList()
                BDGuestCheckColumn = 0
                BDGuestCheckColumnSpan = 7
                GuestCountChangeVisible = False
                BDGuestCheckColumn = 0
                BDGuestCheckColumnSpan = 7
                CombineOrderVisible = True

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

        Private Async Function CombineOrderButtonClicked(OrderId As Integer) As Task
            Try
                For Each o As Ticket In CombineOrdersList

                    If o.OrderId = OrderId Then
                        ' A selection of Nothing counts as False, so the first click selects the
                        ' ticket.
                        o.CombineIsSelected = Not o.CombineIsSelected.GetValueOrDefault()

                    End If
                Next


                ' Clearing first rebuilds the check on every click from the current order plus the
                ' tickets selected now.
                GuestCheckList.Clear()

                Await RecallOrderToCombine(CurrentOrderInfo.OrderId.GetValueOrDefault())


                For Each o As Ticket In CombineOrdersList

                    ' Tickets whose selection is Nothing are skipped.
                    If o.CombineIsSelected Then

                        Await RecallOrderToCombine(o.OrderId.GetValueOrDefault())


                    End If
                Next

                GetTotals(CurrentOrderInfo, GuestCheckList)
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Function

#End Region

    End Class
End Namespace
