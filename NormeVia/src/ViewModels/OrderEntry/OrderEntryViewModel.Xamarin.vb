' Builds the Xamarin logout commands for the order entry view model and works out the current
' amount of a selected discount. InitialSetupXamarin creates both commands, so it must run before
' they are bound. The button command either shows the confirmation popup when an order is open, or
' logs out at once. Confirming in the popup leads to the same XLogout path.
Imports Newtonsoft.Json
Imports System.Windows.Input
Imports Syncfusion
Imports Microsoft.VisualBasic
Imports LormeTia
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports LormeTia.StandardMessages
Imports SettingsHelpers
Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel
        Inherits NormeVia.ViewModels.Base.BaseViewModel

#Region "Fields"
#End Region

#Region "Properties"
        Public Property XLogoutButtonCommand As ICommand
            Get
                Return _XLogoutButtonCommand
            End Get
            Set(value As ICommand)
                ' Equal values are skipped, so bindings are notified only on an actual change.
                If Equals(_XLogoutButtonCommand, value) Then Return
                _XLogoutButtonCommand = value
                OnPropertyChanged(NameOf(XLogoutButtonCommand))
            End Set
        End Property

        Public Property XLogoutConfirmationCommand As ICommand
            Get
                Return _XLogoutConfirmationCommand
            End Get
            Set(value As ICommand)
                If Equals(_XLogoutConfirmationCommand, value) Then Return
                _XLogoutConfirmationCommand = value
                OnPropertyChanged(NameOf(XLogoutConfirmationCommand))
            End Set
        End Property
#End Region

#Region "Methods"
        ''' <summary>
        ''' If creating the commands fails, the error is logged and False is returned instead of
        ''' throwing.
        ''' </summary>
        Private Function InitialSetupXamarin() As Boolean
            Try

                ' The view passes its SfPopupLayout as the command parameter, so the handler can
                ' open it.
                XLogoutButtonCommand = New RelayCommand(Of Syncfusion.XForms.PopupLayout.SfPopupLayout)(AddressOf XLogoutButtonClicked)
                XLogoutConfirmationCommand = New RelayCommand(AddressOf XLogout)

                Return True
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
                Return False
            End Try
        End Function

        Private Sub XLogoutButtonClicked(popupLayout As Syncfusion.XForms.PopupLayout.SfPopupLayout)
            Try
                ' An order counts as open when its id is positive. Items on the guest check set
                ' the flag to True even when the id is 0.
                Dim orderFlag As Boolean? = CurrentOrderInfo.OrderId > 0

                orderFlag = If(GuestCheckOrderItemsCount(GuestCheckList) > 0, True, orderFlag)

                If orderFlag Then

                    popupLayout.Show()
                Else
                    XLogout()
                End If
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

        Private Sub XLogout()
            Try

                ' Shared logout handling runs first, then the Logout message is broadcast, then
                ' the logout control is hidden.
                LogoutButtonClicked()
                WeakReferenceMessenger.Default.Send(New LormeTia.StandardMessages.Logout)
                LogoutVisible = False

            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

#End Region

#Region "Function Discounts"

        Private Sub DiscountLookup(currentDiscountGuid As String, ByRef order As Ticket)
            Try
                Dim discount As Discount = DiscountsCurrentList.Where(Function(x) x.CurrentDiscountGuid = currentDiscountGuid).FirstOrDefault
                ' Discounts assigned to menu items are passed to DiscountMenuAssignment and get no
                ' amount here.
                If discount.MenuItemAssignment Then
                    DiscountMenuAssignment(discount.CurrentDiscountGuid)
                    Return
                End If
                If discount.Calculation = 0 Then
                    Dim discountAmount As Double = 0
                    ' When VatTax is on, pre-tax discounts and id 99999 get the order's VAT
                    ' adjustment for that amount added.
                    If VatTax AndAlso (discount.PreTax OrElse discount.DiscountId = 99999) Then discountAmount = GetOrderVatTaxAdjustment(discount.Amount)
                    discount.CurrentDiscountAmount = discount.Amount + discountAmount
                    discount.CurrentDiscountItemCount = 1
                Else
                    ' Percentage discounts marked pre-tax return without an amount.
                    If discount.PreTax Then Return
                    ' The base is the subtotal plus whichever of surcharge, delivery and taxes the
                    ' flags include. Bar items are removed when excluded, and so are items
                    ' excluded from discounts.
                    Dim DiscountAmtSub As Double? = order.Subtotal
                    If discountIncludeSurcharge Then
                        DiscountAmtSub = DiscountAmtSub + order.SurchargeAmount
                    End If
                    If discountIncludeDeliveryCharge Then
                        DiscountAmtSub = DiscountAmtSub + order.DeliveryCharge
                    End If
                    If discountIncludeTax Then
                        DiscountAmtSub = DiscountAmtSub + (order.Tax1 + order.Tax2 + order.Tax3)
                    End If
                    If discount.ExcludeBarItems Then
                        DiscountAmtSub -= GetBarSubtotal()
                    End If
                    DiscountAmtSub -= GetExcludeFromDiscountSubtotal()

                    ' Amount is a percentage. For example, subtotal 50 plus surcharge 5 at Amount
                    ' 10 gives 55 * 10 * 0.01 = 5.50.
                    discount.CurrentDiscountAmount = DiscountAmtSub * discount.Amount * 0.01
                    discount.CurrentDiscountItemCount = 1
                    discount.DiscountCalculationAmountDescription = FormatCurrency(discount.CurrentDiscountAmount) & " (" & discount.CurrentDiscountItemCount & ")"
                End If
            Catch ex As Exception
                ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

#End Region

    End Class
End Namespace
