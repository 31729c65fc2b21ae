Imports LormeTia
Imports CloudClient
Imports CommunityToolkit.Mvvm.Messaging
Imports CommunityToolkit.Mvvm.Messaging.Messages
Imports MobileEntities
Imports Newtonsoft.Json
Imports PosExtensions
Imports PosExtensions.POSExtenstionsXamarinStandard
Imports PosExtensions.Utilities
Imports PosViewModelsStandard.Models
Imports PosViewModelsStandard.Services
Imports SettingsHelpers
Imports Syncfusion.SfPopupLayout.XForms
Imports Xamarin.Essentials
Imports Xamarin.Forms

Namespace ViewModels.OrderEntry
#Disable Warning IDE1006 ' Naming Styles
Partial Public Class OrderEntryViewModel
#Enable Warning IDE1006 ' Naming Styles
    Private Async Function GetRegularItemActivePriceRuleId(item As RegularMenu) As Task(Of Integer)
        Try
            Dim priceRules = Dataservice.PriceRules.
                                    Where(Function(x) item.PriceRuleIds.Contains(x.Id)).ToList()

            If priceRules.Count = 0 Then
                Return 0
            End If
            Dim priceRuleDTO As New PriceRuleDTO With {
                .CustomerTypeId = CurrentOrderInfo.Customer.CustomerTypeId,
                .LoyaltyCardId = If(CurrentOrderInfo.LoyaltyCardId, 0),
                .OrderTotal = CurrentOrderInfo.OrderTotal,
                .OrderTypeId = If(CurrentOrderInfo.OrderTypeId, 0),
                .PosStationId = MiscUtilities.GetPosStationId(),
                .PriceRules = priceRules
            }

            Dim activePriceRuleId = Await HttpClient.GetActivePriceRuleId(priceRuleDTO)
            Return activePriceRuleId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    Public Async Function AddRegularMenuItemAsync(regularItemId As Integer, Optional skipRetailInventoryCheck As Boolean = False, Optional isReorder As Boolean = False) As Task(Of Boolean)
        Try

            Dim regularItem = Dataservice.RegularMenuItems.FirstOrDefault(Function(x) x.Id = regularItemId)
        Dim retailInventoryCheck As New VerifyRetailInventoryResult With {
                .RetailCount = 0,
                .IsSuccessful = True
            }

        If regularItem Is Nothing Then Return False

        If skipRetailInventoryCheck = False Then
                If TurnInventoryTrackingOn = True Then
                    Dim itemRecipeInventoryCheck = Await HttpClient.VerifyRetailItemRecipeInventory(regularItem.Id, 1)

                    If itemRecipeInventoryCheck.IsSuccessful = False Then

                        WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                                .Message = itemRecipeInventoryCheck.NotValidMessage,
                                .MessageType = NotificationMessageType.Error
                                })
                        Return False
                    End If

                    If (regularItem.isRetail) Then

                        retailInventoryCheck = Await HttpClient.VerifyRetailInventory(regularItem, 1)

                        If retailInventoryCheck.IsSuccessful = False Then

                        WeakReferenceMessenger.Default.Send(New NotificationMessageInfo With {
                            .Message = retailInventoryCheck.NotValidMessage,
                            .MessageType = NotificationMessageType.Error
                        })
                        Return False
                    End If


                    End If

                End If
            End If

            Dim foundExistingGuestCheck = False

        'Count the guest check
        For Each item In GuestCheckList
            If item.GuestCheckName = $"{TT_GUEST} {CurrentGuestCheckNameCount}" Then
                foundExistingGuestCheck = True
                Exit For
            End If
        Next


        If foundExistingGuestCheck = False Then

            Await AddGuestCheck($"{TT_GUEST} {CurrentGuestCheckNameCount}")

        End If
        If Dataservice.SelectedGuestCheck Is Nothing Then
            Await AddGuestCheck($"{TT_GUEST} {CurrentGuestCheckNameCount}")
            GuestCheckList.Add(Dataservice.SelectedGuestCheck)
        End If

        ReturnToInventoryVisible = False

        If (Not DefaultMultiRowsEnabled AndAlso Dataservice.SelectedGuestCheck.Tickets.Any()) OrElse (Dataservice.SelectedGuestCheck.Tickets.Any() AndAlso Dataservice.SelectedGuestCheck.Tickets.FirstOrDefault().ItemStatusID = 3) Then
            If SettingsHelpers.StartupParameters.AddItemToSeperateOrder Then

                ReturnToInventoryVisible = False

                CheckAddItemtoSeperateOrder()
            End If
            Dim appTicket = Dataservice.SelectedGuestCheck.Tickets.FirstOrDefault()

            If appTicket IsNot Nothing AndAlso appTicket.ItemStatusID <> 3 Then
                appTicket.IsChecked = True

                GuestCheckClicked("Checkedonly")


            End If
        End If

        PendingOrders = True
        QuantityVisible = False

        'Add the Pos Menu item
        Dim posMenuItem As New POSMenuItem
        posMenuItem.MenuItemId = regularItemId
        posMenuItem.MenuItemTypeId = 3
        posMenuItem.MenuItemName = regularItem.MenuItemName
        posMenuItem.MenuItemPrice = regularItem.Price


        'Add a random guid
        'Needed since update order item will go to all with the same guid.
        posMenuItem.OrderItemGuid = Guid.NewGuid.ToString

        'Own field since the tickets name could change on us
        posMenuItem.POSMenuItemName = regularItem.POSMenuItemName

        'This price could change, so save it with the item.
        posMenuItem.Price = regularItem.Price


        If SelectedHeaderItem IsNot Nothing Then
            posMenuItem.HeaderItemId = SelectedHeaderItem.Id
        End If

        If Dataservice.SelectedAppTicket Is Nothing Then
            If Dataservice.SelectedGuestCheck Is Nothing Then

                Dim guestCount = 0

                If GuestCheckList IsNot Nothing Then
                    guestCount = GuestCheckList.Count + 1
                End If

                Dataservice.SelectedGuestCheck = New AppGuestCheck With {
                                    .TicketCount = 1,
                                    .GuestCheckName = $"{TT_GUEST} {guestCount}",
                                    .Id = guestCount
                                }

            End If
            Dataservice.SelectedAppTicket = Await ConvertPosMenuItemToTicket(posMenuItem, True, True, False, regularItem)

            Dataservice.SelectedGuestCheck.Tickets.Add(Dataservice.SelectedAppTicket)
        Else
            Dim newAppTicket = Await ConvertPosMenuItemToTicket(posMenuItem, True, True, False, regularItem)

            Dataservice.SelectedAppTicket.Ticketdetails.Add(newAppTicket)
        End If

        'Add the priceRuleId
        Dim activePriceRuleId = Await GetRegularItemActivePriceRuleId(regularItem)

        If activePriceRuleId > 0 Then
            posMenuItem.ActivePriceRuleId = activePriceRuleId
            Dataservice.SelectedAppTicket.ActivePriceRuleId = activePriceRuleId
        End If

        If regularItem.ModifierGroupCount > 0 Then
                If Not isReorder AndAlso
                       (UseQuantitySelector AndAlso
                       ItemHasOnlyOneModifierAndForced(regularItem)) _
                       Then
                    Dim quantity As Double = 1

                    If regularItem.AutoAddForcedModifier = True Then
                        quantity = regularItem.ModifierGroupCount
                    End If

                    Await AddItemQuantity(quantity)

                Else
                    Await ShowModifiers()
                End If
            Else
                itemAddedThisSession = True
            End If


        'Add reorder text
        If isReorder Then
            Dataservice.SelectedAppTicket.KitchenName = "REORDER " & regularItem.POSMenuItemName.ToUpper

            'add prefix
            PlaySoundfile(NotificationSystemSound)
        End If

        'Speak the item name
        If SettingsHelpers.Settings.TextToSpeechEnabled = True Then

            TextToSpeechService.Speak(regularItem.MenuItemName)

        End If


        GetTotals(CurrentOrderInfo, GuestCheckList)

            Return True

        Catch ex As Exception
        ErrorLog.WriteErrorLog(ex)
        Return False
    End Try

    End Function
    Private Async Function ShowModifiers() As Task

        Try

            'Show the modifiers screen
            Await GuestCheckButtonClicked("QUANTITYSHOWMODIFIERS")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function


End Class
End Namespace
