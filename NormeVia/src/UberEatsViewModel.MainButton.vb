' Dispatches every main button press on the Uber Eats screen to the action its string id names. It
' also builds the fulfillment-issue request that tells the customer which items are out of stock.
' Order actions rely on SelectedOrder, the option lists and the inputs prepared earlier by the
' command handlers. Each method catches and logs its own exceptions, so an exception ends the
' action without any notification. API errors are reported by the called methods themselves.
Imports LormeTia
Imports LormeTia.Enums
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.DependencyInjection
Imports CommunityToolkit.Mvvm.Input
Imports CommunityToolkit.Mvvm.Messaging
Imports CloudClient
Imports mastercharge
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports PosExtensions
Imports PosExtensions.MiniReportFormat
Imports PosExtensions.UberEats
Imports PosExtensions.UberEats.Models
Imports PosExtensions.UberEats.Models.UberEatsOrdersListInfo
Imports SettingsHelpers
Imports SettingsHelpers.DataOperations
Imports SettingsHelpers.ErrorReporting
Partial Public Class UberEatsViewModel
Inherits ViewModels.Base.BaseViewModel

#Region " Main Button "

    Private Async Function MainButtonClicked(ByVal id As String) As Task

        Try

            ' HideScreens runs before the dispatch for every id except the two input ids. As a
            ' result, a show id replaces whatever panel was open, while the number pad and
            ' keyboard open on top of the adjust-price panel without closing it.
            If {"adjustpricenumberpad", "adjustpricekeyboard"}.Contains(id) = False Then HideScreens()

            Select Case id

                Case "refresh" : Await GetOrders()
                ' This only hides the screen. The timer keeps polling, because it checks the
                ' settings, not visibility.
                Case "finished" : ServiceReferences.MainWindowRef.UberEatsVisible = False
                Case "acceptorderconfirm" : Await AcceptOrder()

                Case "hidescreens" : HideScreens()
                Case "markorderreadyconfirm" : Await MarkOrderReady()
                Case "cancelorderconfirm" : Await CancelOrder()

                ' Typing a reason is optional, because CancelOrder sends the selected reason code
                ' when UberEatsDenyOrderReason is empty.
                Case "ubereatsdenyreasonkeyboard" : ShowKeyboard(eOnScreenKeyboardType.OnlineOrderStoreRejectedReason, "ENTER THE REASON THAT THE ORDER HAS BEEN REJECTED. THIS VALUE IS NOT REQUIRED.", 50, "", "", 0, False)
                Case "printordersummary"
                Case "authorize" : Await UberEatsAccessTokenFromClientCredentials()

                Case "showupdateorderreadytime" : UpdateOrderReadyTimeVisible = True
                Case "updateorderreadytimeconfirm" : Await UpdateOrderReadyTime()

                Case "showdeliverypartnerfeedback" : DeliveryPartnerFeedbackVisible = True

                Case "showadjustorderprice"

                    ' The adjust-price inputs reset each time the panel opens: the amount becomes
                    ' the text 0 and the reason an empty pair. AdjustOrderPrice therefore sends an
                    ' empty reason code unless one is picked.
                    UberEatsAdjustPriceReason = String.Empty
                    UberEatsAdjustPriceAmount = 0.ToString
                    SelectedAdjustOrderPriceReason = New DescriptionStringValuePair With {.Value = "", .Description = ""}
                    AdjustOrderPriceVisible = True

                Case "adjustorderpriceconfirm" : Await AdjustOrderPrice()

                Case "adjustpricenumberpad"

                    ' Both services come from the toolkit's Ioc container. GetRequiredService
                    ' throws when one is not registered, and the Catch below logs it.
                    Ioc.Default.GetRequiredService(Of OnScreenNumberPadViewModel)().StartOver(OnScreenNumberPadType.AdjustOrderAmount, "ADJUST ORDER AMOUNT", 500.0, 0.0, True)
                    Ioc.Default.GetRequiredService(Of MainWindowViewModel)().NumberPadVisible = True

                Case "adjustpricekeyboard"

                    Ioc.Default.GetRequiredService(Of OnScreenKeyboardViewModel)().StartOver(eOnScreenKeyboardType.OnlineOrderAdjustPriceReason, "ENTER THE REASON THAT THE ORDER AMOUNT HAS BEEN ADJUSTED.", 100, "", "", 0, False)
                    Ioc.Default.GetRequiredService(Of MainWindowViewModel)().KeyboardVisible = True

                ' The out-of-stock panel shows the rows FillOutOfStockList built when
                ' ShowManageOrder ran for the selected order.
                Case "showitemoutofstock" : OutOfStockVisible = True
                Case "showfulfillmentissues" : FulfillmentIssuesVisible = True

                Case "hideoutofstock" : OutOfStockVisible = False
                Case "outofstocknotifycustomer" : Await OutOfStockNotifyCustomer()

            End Select

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Function

    Private Async Function OutOfStockNotifyCustomer() As Task

        Try

            ' One issue is built for each row flagged in OutOfStockList, and every issue has the
            ' same store response, issue type and action type.
            Dim request As New UberEatsFulfillmentIssuesRequest.Rootobject With {.clientId = UberEatsSettings.UberEatsClientId, .orderId = SelectedOrder.id}

            Dim issues As New List(Of UberEatsFulfillmentIssuesRequest.Fulfillment_Issues)

            For Each item As OutOfStockInfo In OutOfStockList.Where(Function(x) x.IsOutOfStock)

                ' Flagged rows are matched back by cart_item_id among the first cart's top-level
                ' items only. For a flagged modifier row, mealItem is Nothing, reading mealItem.id
                ' throws, and no request is sent.
                Dim mealItem As UberEatsOrdersListInfo.Item = SelectedOrder.carts(0).items.Where(Function(x) x.cart_item_id = item.CartItemId).FirstOrDefault

                Dim issue As New UberEatsFulfillmentIssuesRequest.Fulfillment_Issues

                issue.store_response = "OUT OF STOCK"
                issue.issue_type = "OUT_OF_ITEM"
                issue.action_type = "ASK_CUSTOMER"

                Dim rootItem As New UberEatsFulfillmentIssuesRequest.Root_Item With {
                    .id = mealItem.id,
                    .title = item.ItemName,
                    .cart_item_id = item.CartItemId,
                    .customer_id = mealItem.customer_id
                }

                ' Quantity and default quantity are both copied from the ordered quantity, so each
                ' issue reports the full ordered amount.
                Dim quantity As New UberEatsFulfillmentIssuesRequest.Quantity With {
                    .amount = mealItem.quantity.amount,
                    .unit = mealItem.quantity.unit
                }

                rootItem.quantity = quantity

                Dim defaultQuantity As New UberEatsFulfillmentIssuesRequest.Default_Quantity With {
                    .amount = mealItem.quantity.amount,
                    .unit = mealItem.quantity.unit
                }

                rootItem.default_quantity = defaultQuantity

                issue.root_item = rootItem

                issues.Add(issue)

            Next
            request.fulfillment_issues = issues

            ' The response text is written to the console after the request, unparsed. Neither the
            ' out-of-stock rows nor the panel state change here.
            Dim jsonResult As String = Await HttpClient.ResolveFulfillmentIssues(request)

            Console.WriteLine(JsonConvert.SerializeObject(request, Formatting.Indented))

            Console.WriteLine(jsonResult)

        Catch ex As Exception
            ex.WriteErrorLog
        End Try

    End Function

#End Region

End Class
