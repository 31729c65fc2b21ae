Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging
Imports SettingsHelpers

Namespace ViewModels.CustomerInfo
    Partial Public Class CustomerInfoViewModel

#Region "Private Methods"

        ''' <summary>
        ''' Async Sub, so exceptions can't reach the caller. They are caught and logged here.
        ''' </summary>
        Private Async Sub CustomerResultsButtonClicked(customerDetailsId As Integer)
            Try
                Await LoadCustomer(customerDetailsId, False)

                ' The customer is always loaded. The continue message goes out only when not
                ' opened from the account button and the customer isn't blocked (no value counts as not blocked).
                If IsFromCustomerAccountButton = False Then
                    If Not SelectedCustomer.IsBlocked.GetValueOrDefault Then
                        Dim customerInfoMessage As New CustomerInfoContinueMessage
                        With customerInfoMessage
                            .CustomerDetailsId = SelectedCustomerDetail.CustomerDetailsId
                            .OrderTypeId = OrderTypeId 'Maybe a different order type was selected from after the customer was entered
                            .CalledFromOrderEntryScreen = CalledFromOrderEntryScreen 'If true, it will add an order
                            ' An empty TaxExempt is sent as not exempt.
                            .TaxExempt = SelectedCustomer.TaxExempt.GetValueOrDefault()
                            .DeliveryZoneId = SelectedCustomerDetail.DeliveryZoneId
                            .LoyaltyCardId = If(IsNumeric(SelectedCustomer.LoyaltyCardId), CInt(SelectedCustomer.LoyaltyCardId), 0)
                            .IsFromCustomerAccountButton = IsFromCustomerAccountButton
                            .CalledFromCallCenterScreen = CalledFromCallCenterScreen
                        End With
                        ' Delivered to recipients registered for CustomerInfoContinueMessage on
                        ' the default weak-reference messenger.
                        WeakReferenceMessenger.Default.Send(customerInfoMessage)
                    End If
                End If

            Catch ex As Exception
                Call ErrorLog.WriteErrorLog(ex)
            End Try
        End Sub

#End Region

    End Class
End Namespace
