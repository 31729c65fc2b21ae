/*
 * Connects a page to the app-wide weak-reference messenger so that messages from view models turn
 * into navigation, prompts, alerts and order actions, starts two repeating timers, and creates
 * several view models ahead of time. Each handler passes its work to a private helper. The helper
 * gets view models from Ioc, calls them, then moves between pages through PagesFactory. Every
 * helper catches its own exceptions, reports them to App Center Crashes and returns false or
 * nothing instead of rethrowing. The main window view model is looked up again through vm() each
 * time it is used.
 */
using System;
using System.Threading.Tasks;
using LormeTia;
using static LormeTia.StandardMessages;
using LanviVel.Messaging;
using LanviVel.Services;
using LanviVel.Utilities;
using LanviVel.ViewModels;
using NormeVia;
using NormeVia.ViewModels.OrderEntry;
using Microsoft.AppCenter.Crashes;
using CommunityToolkit.Mvvm.DependencyInjection;
using CommunityToolkit.Mvvm.Messaging;
using Xamarin.CommunityToolkit.Extensions;
using Xamarin.CommunityToolkit.UI.Views.Options;
using Xamarin.Essentials;
using Xamarin.Forms;

namespace LanviVel.Utilities;

public static class MainPageShared
{
    /// <summary>
    /// Every registration uses the page as recipient, and WeakReferenceMessenger accepts one
    /// handler per message type per recipient. Calling this twice with the same page therefore
    /// throws at the first Register, and the catch below skips everything after it.
    /// </summary>
    public static void InitializeMessenger(Page page)
    {
        // A single try covers the whole setup, so a failure at any step leaves every later
        // registration, both timers and the view-model creation undone.
        try
        {
            //Messages to handle failed login attempts
            vm().SetLoginScreenVisible(true);

            // In each handler r is the recipient (this page) and x is the message, whose fields
            // are passed on to the helpers.
            WeakReferenceMessenger.Default.Register<XamarinPopAsyncMessage>(page, async (r, x) =>
            {
                await PagesFactory.PopAsync();
            });

            WeakReferenceMessenger.Default.Register<ShowCustomerInfoScreen>(page, (r, x) =>
            {
                //This shows the customer vue screen
                var vm = Ioc.Default.GetRequiredService<MainWindowViewModel>();
                vm.CustomerInfoVisible = true;
            });

            WeakReferenceMessenger.Default.Register<ReloadData>(page, async (r, x) =>
            {
                await ReloadData();
            });

            WeakReferenceMessenger.Default.Register<UserLogin>(page, async (r, x) =>
            {
                await UserLogin(x.UserId);
            });

            WeakReferenceMessenger.Default.Register<RecallOrderMessage>(page, async (r, x) =>
            {
                await RecallOrder(x.OrderId);
            });

            WeakReferenceMessenger.Default.Register<OrderLookupPrompt>(page, async (r, x) =>
            {
                await OrderLookupPrompt(page);
            });

            // AddOrderNote gets the page because the prompt must be shown on it.
            WeakReferenceMessenger.Default.Register<AddOrderNoteMessage>(page, async (r, x) => { await AddOrderNote(page); });

            KeyboardPrompt.Register(page);

            WeakReferenceMessenger.Default.Register<HideCustomerInfoScreen>(page, (r, x) => { vm().CustomerInfoVisible = false; });

            // The customer page's MAP and ROUTE
            WeakReferenceMessenger.Default.Register<ShowCustomerInfoMapMessage>(page, async (r, x) => { await Views.CustomerInfo.CustomerInfoMapPage.Show(null, x.DestinationAddress); });
            // The map message passes a null origin, so only the destination is shown; the
            // directions message passes both ends to the same page.
            WeakReferenceMessenger.Default.Register<ShowCustomerInfoDirectionsMessage>(page, async (r, x) => { await Views.CustomerInfo.CustomerInfoMapPage.Show(x.OriginAddress, x.DestinationAddress); });

            WeakReferenceMessenger.Default.Register<XamarinPushMessage>(page, async (r, x) =>
            {
                await ProcessMessage.ProcessXamarinPushMessage(x.PageType, x.CachePages);
            });

            WeakReferenceMessenger.Default.Register<XamarinRemovePageMessage>(page, async (r, x) =>
            {
                await ProcessMessage.ProcessXamarinRemovePageMessage(x.PageType);
            });

            WeakReferenceMessenger.Default.Register<XamarinPopToRootMessage>(page, async (r, x) =>
            {
                await PagesFactory.PopToRootAsync();
            });

            WeakReferenceMessenger.Default.Register<XamarinCombineOrderMessage>(page, async (r, x) =>
            {
                await CombineOrders(x.OrderId);
            });

            WeakReferenceMessenger.Default.Register<XamarinSplitMethodsMessage>(page, async (r, x) =>
            {
                await SplitMethods(x.OrderId);
            });

            WeakReferenceMessenger.Default.Register<XamarinSplitEvenMessage>(page, async (r, x) =>
            {
                await SplitEven();
            });

            WeakReferenceMessenger.Default.Register<SplitFromSeatingChartMessage>(page, (r, x) =>
            {
                SplitFromSeatingChart(x.OrderId);
            });
                
            WeakReferenceMessenger.Default.Register<TransferFromSeatingChartMessage>(page, async (r, x) =>
            {
                await TransferFromSeatingChart(x.OrderId);
            });
                
            WeakReferenceMessenger.Default.Register<VoidFromSeatingChartMessage>(page, async (r, x) =>
            {
                await VoidFromSeatingChart(x.OrderId);
            });

            WeakReferenceMessenger.Default.Register<CombineFromSeatingChartMessage>(page, (r, x) =>
            {
                CombineFromSeatingChart(x.OrderId);
            });
            
            // DisplayAlert is not awaited, so the handler returns before the alert is dismissed.
            WeakReferenceMessenger.Default.Register<DisplayAlert>(page, (r, x) => { page.DisplayAlert(x.Title, x.Message, x.Button); });

            WeakReferenceMessenger.Default.Register<LormeTia.StandardMessages.XamarinSnackBarMessage>(page,
                async (r, x) =>
                {
                    var snackbarOptions = SnackBarHelpers.GetSnackBarOptions(x);
                    await page.DisplaySnackBarAsync(snackbarOptions);
                });

            //Responsible for periodically checking service connection status
            Device.StartTimer(TimeSpan.FromSeconds(10), () =>
            {
                _ = Task.Run(async () =>
                {
                    await ConnectivityHelpers.ServiceCheckMainPage();
                });
                return true;
            });


            //Counts the auto-logout interval (setting AutoLogoutInterval, seconds) down while a user is logged in
            var secondsRemaining = 0;
            // secondsRemaining is captured by the lambda and shared between ticks. While the login
            // screen shows or the setting is 0 or less, it is reset to the full interval on each
            // tick. Example: with AutoLogoutValue 60, the first tick after login shows 59, and the
            // sixtieth tick shows 0 and calls Logout.
            Device.StartTimer(TimeSpan.FromSeconds(1), () =>
            {
                var main = vm();
                if (main.LoginScreenVisible || main.AutoLogoutValue <= 0) { secondsRemaining = main.AutoLogoutValue; return true; }
                // The pre-decrement means the value shown is the value after this tick. The total
                // interval and the page width go along with it for display.
                main.SetAutoLogout((--secondsRemaining).ToString(), "Red", false, main.AutoLogoutValue, page.Width);
                // Logout is not awaited, and this callback still returns true, so the timer keeps
                // ticking afterwards.
                if (secondsRemaining <= 0) _ = main.Logout();
                return true;
            });

            // This is required to get things going
            _ = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            _ = Ioc.Default.GetRequiredService<SeatingChartXamarinViewModel>();
            _ = Ioc.Default.GetRequiredService<ProgramInfoViewModel>();
            // The time clock reads its settings on the setup message too, so it must exist before it is sent
            _ = Ioc.Default.GetRequiredService<TimeClockViewModel>();
            // So does the customer page (number pad limit, order history length, account expiry)
            _ = Ioc.Default.GetRequiredService<NormeVia.ViewModels.CustomerInfo.CustomerInfoViewModel>();
        }
        catch (Exception ex)
        {
            // Failures are only logged; the page keeps whatever registrations were made before the
            // exception.
            Crashes.TrackError(ex);
        }
    }

    /// <summary>
    /// If resolving fails, a new MainWindowViewModel that is not registered is returned, so
    /// anything read from it or set on it in that case does not reach the registered instance.
    /// </summary>
    private static MainWindowViewModel vm()
    {
        try
        {
            return Ioc.Default.GetRequiredService<MainWindowViewModel>();
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
            return new MainWindowViewModel();
        }
    }

    /// <summary>
    /// The whole sequence runs on the main thread in a fixed order: show the sync indicator, set up
    /// the data service, send the base setup message, send the initial setup message, hide the
    /// indicator, then tell LoginViewModel subscribers that the sync is done. With five 1-second
    /// pauses, the sequence takes at least five seconds. The handler discards the bool result.
    /// </summary>
    private static async Task<bool> ReloadData()
    {
        try
        {
            await MainThread.InvokeOnMainThreadAsync(async () =>
            {
                // Shows the exclamation point
                WeakReferenceMessenger.Default.Send(new SyncDataMessage { IsVisible = true });

                // This was added for the "message has not yet been sent" errors...
                await Task.Delay(1000);

                //This sets up the viewModel.Dataservice
                await vm().InitializeDataService();

                // This was added for the "message has not yet been sent" errors...
                await Task.Delay(1000);

                //Downloads the face page items
                WeakReferenceMessenger.Default.Send(new BaseViewModelSetupMessage());

                // This was added for the "message has not yet been sent" errors...
                await Task.Delay(1000);

                //Downloads the rest of the stuff in the background
                WeakReferenceMessenger.Default.Send(new ViewModelInitialSetupMessage());
                await Task.Delay(1000);

                //Hides the exclamation point
                WeakReferenceMessenger.Default.Send(new SyncDataMessage { IsVisible = false });
                // MessagingCenter is Xamarin.Forms' own messenger, separate from
                // WeakReferenceMessenger; the LoginViewModel instance is the sender, so only
                // subscribers listening for that sender type receive it.
                MessagingCenter.Send(Ioc.Default.GetRequiredService<LoginViewModel>(), Views.Message.SyncDataSuccessfully);
                await Task.Delay(1000);
            });

            return true;
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
            return false;
        }
    }

    /// <summary>
    /// The user is fetched by id through the data service's HTTP client. The login screen is hidden
    /// only after UserLoggedIn completes, and hiding it arms the auto-logout countdown. If any step
    /// throws, the screen stays visible.
    /// </summary>
    private static async Task<bool> UserLogin(int userId)
    {
        try
        {
            var user = await vm().Dataservice.HttpClient.UserById(userId);
            await vm().UserLoggedIn(user);
            vm().SetLoginScreenVisible(false);
            return true;
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
            return false;
        }
    }

    private static async Task<bool> AddOrderNote(Page page)
    {
        try
        {
            // The arguments are: accept "OK", cancel "Cancel", no placeholder, no length limit
            // (-1), the default keyboard, and the current notes as the starting text. Cancelling
            // yields null, and a blank entry is also ignored, so notes can't be cleared here.
            // After ConfigureAwait(false) the assignment may run off the UI thread.
            var orderNote = await page.DisplayPromptAsync(vm().TT_ORDERNOTES, vm().TT_ENTERTHEORDERNOTES, "OK", "Cancel", null, -1, null, ServiceReferences.OrderEntryRef().CurrentOrderInfo.Notes).ConfigureAwait(false);
            if (!string.IsNullOrWhiteSpace(orderNote)) ServiceReferences.OrderEntryRef().CurrentOrderInfo.Notes = orderNote;
            return true;
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
            return false;
        }
    }

    private static async Task<bool> OrderLookupPrompt(Page page)
    {
        try
        {
            // Input is capped at 10 characters on a numeric keyboard. A cancelled prompt yields
            // null, and that null is still sent as the OrderId.
            var orderId = await page.DisplayPromptAsync(vm().TT_SEARCHBYORDERNUMBER, vm().TT_ENTERTHEORDERNUMBER, vm().TT_SEARCH, vm().TT_CANCEL, vm().TT_ORDERID, 10, Keyboard.Numeric);
            WeakReferenceMessenger.Default.Send(new OrderLookup { OrderId = orderId });
            return true;
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
            return false;
        }
    }

    /// <summary>
    /// ActiveOrderId is set first because the confirmation acts on the view model's current order.
    /// The orders list then replaces the top page.
    /// </summary>
    private static async Task<bool> TransferFromSeatingChart(int orderId)
    {
        try
        {
            var vm = Ioc.Default.GetRequiredService<NormeVia.OrdersListViewModel>();
            vm.ActiveOrderId = orderId;
            await vm.ServerTransferTabletShowConfirmation();
            await PagesFactory.PopThenPushAsync<Views.OrdersList.OrdersListPage>();
            return true;
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
            return false;
        }
    }

    /// <summary>
    /// This handler runs synchronously and does no navigation; it only starts the split and hides
    /// the seating chart.
    /// </summary>
    private static void SplitFromSeatingChart(int orderId)
    {
        try
        {
            var vm = Ioc.Default.GetRequiredService<NormeVia.OrdersListViewModel>();
            vm.ActiveOrderId = orderId;
            vm.SplitClicked();
            // The full name is needed because the local variable vm hides the vm() method inside
            // this body.
            LanviVel.Utilities.MainPageShared.vm().SeatingChartVisible = false;
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
        }
    }

    private static bool CombineFromSeatingChart(int orderId)
    {
        try
        {
            var vm = Ioc.Default.GetRequiredService<NormeVia.OrdersListViewModel>();
            vm.ActiveOrderId = orderId;
            vm.CombineClicked();
            return true;
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
            return false;
        }
    }

    /// <summary>
    /// The order id reaches the view model twice, as ActiveOrderId and as the confirmation
    /// argument.
    /// </summary>
    private static async Task<bool> VoidFromSeatingChart(int orderId)
    {
        try
        {
            var vm = Ioc.Default.GetRequiredService<NormeVia.OrdersListViewModel>();
            vm.ActiveOrderId = orderId;
            await vm.VoidShowConfirmation(orderId);
            await PagesFactory.PopThenPushAsync<Views.OrdersList.OrdersListPage>();
            return true;
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
            return false;
        }
    }

    /// <summary>
    /// Only the order id is passed; the other ids and the guest count are 0, the flags are false
    /// and the store id is empty. The result of StartOrder is ignored, so true is returned unless
    /// StartOrder itself throws.
    /// </summary>
    private static async Task<bool> RecallOrder(int orderId)
    {
        try
        {
            await StartOrder(0, orderId, 0, 0, 0, 0, false, false, 0, string.Empty);
            return true;
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
            return false;
        }
    }

    /// <summary>
    /// StartOrder returns false on every path and catches its own errors. The order is started
    /// first, and only then is the Orders page pushed with caching on, so the page opens with the
    /// new order in place.
    /// </summary>
    private static async Task<bool> StartOrder(int orderTypeId, int orderId, int customerDetailsId, int deliveryZoneId, int seatingChartId, int guestCount, bool isReorder, bool taxExemptCustomer, int loyaltyCardId, string storeId)
    {
        try
        {
            var args = new StartOrderArgs
            {
                OrderTypeId = orderTypeId,
                OrderId = orderId,
                CustomerDetailsId = customerDetailsId,
                DeliveryZoneId = deliveryZoneId,
                SeatingChartID = seatingChartId,
                GuestCount = guestCount,
                IsReorder = isReorder,
                TaxExemptCustomer = taxExemptCustomer,
                LoyaltyCardId = loyaltyCardId,
                LoyaltyCardTrack = "",
                StoreId = storeId
            };
            // The LoyaltyCardTrack value set above is always empty.
            await Ioc.Default.GetRequiredService<OrderEntryViewModel>().StartOrder(args, false);
            await ProcessMessage.ProcessXamarinPushMessage(XamarinPageType.Orders, true); // Move to order page
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
        }

        return false;
    }

    /// <summary>
    /// The view model is prepared with the order before navigation, so the page opens with that
    /// order loaded. Phones get a separate page variant. The method returns false in every case.
    /// </summary>
    private static async Task<bool> CombineOrders(int orderId)
    {
        try
        {
            await Ioc.Default.GetRequiredService<OrderEntryViewModel>().ShowCombineOrder(orderId);
            if (ProcessMessage.IsPhone())
            {
                await PagesFactory.PopThenPushAsync<Views.OrderEntry.CombineOrdersPage_Phone>();
                return false;
            }

            await PagesFactory.PopThenPushAsync<Views.OrderEntry.CombineOrdersPage>();
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
        }

        return false;
    }

    private static async Task<bool> SplitMethods(int orderId)
    {
        try
        {
            await Ioc.Default.GetRequiredService<OrderEntryViewModel>().ShowSplitMethods(orderId);
            if (ProcessMessage.IsPhone())
            {
                await PagesFactory.PopThenPushAsync<Views.OrderEntry.SplitMethodsPage_Phone>();
                return false;
            }

            await PagesFactory.PopThenPushAsync<Views.OrderEntry.SplitMethodsPage>();
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
        }

        return false;
    }

    /// <summary>
    /// SplitEven prepares no view model; it only swaps in the phone or tablet page. It returns
    /// false in every case.
    /// </summary>
    private static async Task<bool> SplitEven()
    {
        try
        {
            if (ProcessMessage.IsPhone())
            {
                await PagesFactory.PopThenPushAsync<Views.OrderEntry.SplitEvenPage_Phone>();
                return false;
            }

            await PagesFactory.PopThenPushAsync<Views.OrderEntry.SplitEvenPage>();
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
        }

        return false;
    }
}
