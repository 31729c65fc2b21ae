/*
 * Turns a XamarinPageType request into navigation. ProcessXamarinPushMessage maps each value to a
 * page class and pushes it through PagesFactory, and ProcessXamarinRemovePageMessage removes a few
 * of those pages again. Many values have a separate _Phone page, chosen through IsPhone from the
 * device idiom, so the remove path repeats the same choice to reach the page that was pushed. Some
 * cases first prepare a view model from the Ioc.Default container and await it before pushing.
 * Both methods report exceptions through Crashes.TrackError and return false; true means only that
 * no exception occurred.
 */
using static LormeTia.StandardMessages;
using LanviVel.ViewModels;
using NormeVia;
using NormeVia.ViewModels.Inventory;
using NormeVia.ViewModels.OrderEntry;
using LanviVel.Services;
using Microsoft.AppCenter.Crashes;
using System;
using CommunityToolkit.Mvvm.DependencyInjection;
using System.Threading.Tasks;
using Xamarin.Forms;
using LanviVel.Views.OrderEntry;
using LanviVel.Views;
using LanviVel.Views.Connection;
using LanviVel.Views.Inventory;
using LanviVel.Views.CustomerInfo;
using LanviVel.Views.TimeClock;
using LanviVel.ProgramInfo;
using LanviVel.Views.CreditCards;
using LanviVel.Views.Login;
using LanviVel.Views.BarcodeScanner;

namespace LanviVel.Messaging
{
    /// <summary>
    /// Has no members; constructing it does nothing.
    /// </summary>
    internal class InitializeMessengerMainPage
    {
        public InitializeMessengerMainPage()
        {
        }
    }

    internal static class ProcessMessage
    {
        /// <summary>
        /// Only the phone idiom counts. Tablet, desktop and any other idiom make callers take the
        /// full-size page, as does a failure to read the idiom.
        /// </summary>
        public static bool IsPhone()
        {
            try
            {
                return Device.Idiom == TargetIdiom.Phone;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
                return false;
            }
        }
        
        /// <summary>
        /// Each push is awaited, so the returned task finishes after the page push does and push
        /// failures reach the catch below. cachePages reaches PagesFactory only in the
        /// CustomerInfo, CustomerInfoFieldsPage and SeatingChartViewNoCache cases; every other case
        /// passes true whatever the caller sends.
        /// </summary>
        public static async Task<bool> ProcessXamarinPushMessage(XamarinPageType pushType, bool cachePages = true)
        {
            try
            {
                // A value with no case skips the switch, pushes nothing and still returns true.
                switch (pushType)
                {
                    case XamarinPageType.BarcodeScannerPage:
                        // The barcode scanner page has no phone variant here and opens the same
                        // class on every idiom.
                        await PagesFactory.PushAsync<BarcodeScannerPage>(true);
                        break;
                    case XamarinPageType.BarMenuPage:
                        // Bar pages such as the bar menu, recipes and tab limit views push one
                        // class on every idiom.
                        await PagesFactory.PushAsync<BarMenuPage>(true);
                        break;
                    case XamarinPageType.BarModifiersView:
                    // The selected drink's bar modifiers, as the guest check names them.
                    case XamarinPageType.AsyncBarGunModal:
                        // Both bar modifier values open the same view.
                        await PagesFactory.PushAsync<BarModifiersView>(true);
                        break;
                    case XamarinPageType.BarRecipesView:
                        await PagesFactory.PushAsync<BarRecipesView>(true);
                        break;
                    case XamarinPageType.BarTabLimitView:
                        await PagesFactory.PushAsync<BarTabLimitView>(true);
                        break;
                    case XamarinPageType.ButtonsPage:
                        // The idiom is checked on every call rather than once, so the choice
                        // follows the running device.
                        if (IsPhone())
                            await PagesFactory.PushAsync<ButtonsPage_Phone>(true);
                        else
                            await PagesFactory.PushAsync<ButtonsPage>(true);
                        break;
                    case XamarinPageType.CancelOrderButtonsView:
                        await PagesFactory.PushAsync<CancelOrderButtonsView>(true);
                        break;
                    case XamarinPageType.CombineOrdersPage:
                        // As with ButtonsPage, combining orders has separate phone and tablet
                        // classes, each pushed with true.
                        if (IsPhone())
                            await PagesFactory.PushAsync<CombineOrdersPage_Phone>(true);
                        else
                            await PagesFactory.PushAsync<CombineOrdersPage>(true);
                        break;
                    case XamarinPageType.CompOrderConfirmationView:
                        await PagesFactory.PushAsync<CompOrderConfirmationView>(true);
                        break;
                    case XamarinPageType.ConnectionPage:
                        // Both properties are set on the container's ConnectionPageViewModel
                        // before the push, so the page finds them set when it appears.
                        // GetRequiredService throws if the type isn't registered; that lands in
                        // the catch and returns false.
                        Ioc.Default.GetRequiredService<ConnectionPageViewModel>().IsMainPageLoaded = true;
                        Ioc.Default.GetRequiredService<ConnectionPageViewModel>().NotificationVisible = false;
                        await PagesFactory.PushAsync<ConnectionPage>(true);
                        break;
                    case XamarinPageType.CreditCardsPage:
                        // Both credit card pages split by idiom and pass true regardless of
                        // cachePages.
                        if (IsPhone())
                            await PagesFactory.PushAsync<CreditCardsPage_Phone>(true);
                        else
                            await PagesFactory.PushAsync<CreditCardsPage>(true);
                        break;
                    case XamarinPageType.CreditCardsTransactionsPage:
                        if (IsPhone())
                            await PagesFactory.PushAsync<CreditCardsTransactionsPage_Phone>(true);
                        else
                            await PagesFactory.PushAsync<CreditCardsTransactionsPage>(true);
                        break;
                    case XamarinPageType.CustomerInfo:
                        // Unlike most cases, this one forwards the caller's cachePages flag;
                        // ProcessXamarinRemovePageMessage has a matching case for this value.
                        if (IsPhone())
                            await PagesFactory.PushAsync<CustomerInfoPage_Phone>(cachePages);
                        else
                            await PagesFactory.PushAsync<CustomerInfoPage>(cachePages);
                        break;
                    case XamarinPageType.CustomerInfoFieldsPage:
                        // This follows the same pattern as CustomerInfo: an idiom split plus the
                        // forwarded flag, with a matching removal case.
                        if (IsPhone())
                            await PagesFactory.PushAsync<CustomerInfoFieldsPage_Phone>(cachePages);
                        else
                            await PagesFactory.PushAsync<LanviVel.Views.CustomerInfo.CustomerInfoFieldsPage>(cachePages);
                        break;
                    case XamarinPageType.CustomerSelectPage:
                        // Clears any query already held by the shared OrderEntryViewModel before
                        // the selection page opens.
                        Ioc.Default.GetRequiredService<OrderEntryViewModel>().CustomerSearchQuery = string.Empty;
                        await PagesFactory.PushAsync<CustomerSelectPage>(true);
                        break;
                    case XamarinPageType.DiscountsPage:
                        if (IsPhone())
                            await PagesFactory.PushAsync<DiscountsPage_Phone>(true);
                        else
                            await PagesFactory.PushAsync<DiscountsPage>(true);
                        break;
                    case XamarinPageType.GratuityPage:
                        if (IsPhone())
                            await PagesFactory.PushAsync<GratuityPage_Phone>(true);
                        else
                            await PagesFactory.PushAsync<GratuityPage>(true);
                        break;
                    case XamarinPageType.InventoryCountPage:
                        // InitialSetup finishes before the push; if it throws, the page is never
                        // pushed and false is returned.
                        await Ioc.Default.GetRequiredService<InventoryCountPageViewModel>().InitialSetup();
                        // The page is pushed only after InitialSetup above has completed, so it
                        // opens with its view model already prepared.
                        await PagesFactory.PushAsync<LanviVel.Views.Inventory.InventoryCountPage>(true);
                        break;
                    case XamarinPageType.InventoryCountEditorPage:
                        // No view model setup runs before the count editor is pushed.
                        await PagesFactory.PushAsync<LanviVel.Views.Inventory.InventoryCountEditorPage>(true);
                        break;
                    case XamarinPageType.InventoryShrinkagePage:
                        // This uses the same setup-then-push order as the count page, on the
                        // shrinkage view model.
                        await Ioc.Default.GetRequiredService<InventoryShrinkagePageViewModel>().InitialSetup();
                        await PagesFactory.PushAsync<LanviVel.Views.Inventory.InventoryShrinkagePage>(true);
                        break;
                    case XamarinPageType.InventoryShrinkageEditorPage:
                        await PagesFactory.PushAsync<LanviVel.Views.Inventory.InventoryShrinkageEditorPage>(true);
                        break;
                    case XamarinPageType.InventoryMainPage:
                        // The inventory main, new item and receive pages are pushed without any
                        // view model preparation.
                        await PagesFactory.PushAsync<InventoryMainPage>(true);
                        break;
                    case XamarinPageType.InventoryNewItemPage:
                        await PagesFactory.PushAsync<InventoryNewItemPage>(true);
                        break;
                    case XamarinPageType.InventoryReceivePage:
                        await PagesFactory.PushAsync<InventoryReceivePage>(true);
                        break;
                    case XamarinPageType.InventoryReceiveEditorPage:
                        await PagesFactory.PushAsync<LanviVel.Views.Inventory.InventoryReceiveEditorPage>(true);
                        break;
                    case XamarinPageType.LoyaltyCardPage:
                        await PagesFactory.PushAsync<LoyaltyCardPage>(true);
                        break;
                    case XamarinPageType.MenuCategoriesPage:
                        // This value pushes the phone page on every idiom; there is no tablet
                        // branch.
                        await PagesFactory.PushAsync<MenuCategoriesPage_Phone>(true);
                        break;
                    case XamarinPageType.MiscItemView:
                        await PagesFactory.PushAsync<MiscItemView>(true);
                        break;
                    case XamarinPageType.ModifiersPage:
                    // The selected item's modifiers, as the guest check names them.
                    case XamarinPageType.AsyncModifyModifiersPage:
                        // ProcessXamarinRemovePageMessage repeats this phone/tablet choice when
                        // these values are removed.
                        if (IsPhone())
                            await PagesFactory.PushAsync<ModifiersPage_Phone>(true);
                        else
                            await PagesFactory.PushAsync<ModifiersPage>(true);
                        break;
                    case XamarinPageType.NewBarTabView:
                        await PagesFactory.PushAsync<NewBarTabView>(true);
                        break;
                    case XamarinPageType.NewOrder:
                        // Both variants of the new order page are pushed with true.
                        if (IsPhone())
                            await PagesFactory.PushAsync<NewOrder_Phone>(true);
                        else
                            await PagesFactory.PushAsync<NewOrder>(true);
                        break;
                    case XamarinPageType.OrderEntryPage:
                        // The phone order entry class is OrderEntryPagePhone, without the
                        // underscore the other phone variants use.
                        if (IsPhone())
                            await PagesFactory.PushAsync<OrderEntryPagePhone>(true);
                        else
                            await PagesFactory.PushAsync<OrderEntryPage>(true);
                        break;
                    case XamarinPageType.OrderInfoPage:
                        if (IsPhone())
                            await PagesFactory.PushAsync<OrderInfoPage_Phone>(true);
                        else
                            await PagesFactory.PushAsync<OrderInfoPage>(true);
                        break;
                    case XamarinPageType.OrderItemView:
                    // A tapped guest check line, as the guest check names it.
                    case XamarinPageType.GuestCheckItemDetail:
                        // Both line-detail values open the same OrderItemView.
                        await PagesFactory.PushAsync<OrderItemView>(true);
                        break;
                    case XamarinPageType.OrdersListPage:
                        // Orders are fetched through the view model before either list page is
                        // pushed, on both idioms; a failing fetch skips the push.
                        await Ioc.Default.GetRequiredService<OrdersListViewModel>().GetOrders();
                        if (IsPhone())
                            await PagesFactory.PushAsync<LanviVel.Views.OrdersList.OrdersListPage_Phone>(true);
                        else
                            await PagesFactory.PushAsync<LanviVel.Views.OrdersList.OrdersListPage>(true);
                        break;
                    case XamarinPageType.ProgramInfo:
                        // The release check completes before the program info page appears; if it
                        // throws, the push is skipped.
                        await Ioc.Default.GetRequiredService<ProgramInfoViewModel>().NewReleaseCheck();
                        await PagesFactory.PushAsync<LanviVel.ProgramInfo.ProgramInfoPage>(true);
                        break;
                    case XamarinPageType.RefundConfirmationView:
                        await PagesFactory.PushAsync<RefundConfirmationView>(true);
                        break;
                    case XamarinPageType.RegularMenuPage:
                    // The regular menu's item list, as the category buttons name it.
                    case XamarinPageType.itemListPage:
                        // Both menu list values open RegularMenuPage on every idiom; the phone
                        // category page is reached through MenuCategoriesPage instead.
                        await PagesFactory.PushAsync<RegularMenuPage>(true);
                        break;
                    case XamarinPageType.RemovedItemReasonsPage:
                    // The reasons for removing the selected line, as the guest check names them.
                    case XamarinPageType.AsyncRemoveItemReasonPage:
                        // Both removal-reason values open one page.
                        await PagesFactory.PushAsync<RemovedItemReasonsPage>(true);
                        break;
                    case XamarinPageType.RetailView:
                        await PagesFactory.PushAsync<RetailView>(true);
                        break;
                    case XamarinPageType.ReturnToInventoryView:
                        await PagesFactory.PushAsync<ReturnToInventoryView>(true);
                        break;
                    case XamarinPageType.Scale:
                        await PagesFactory.PushAsync<Scale>(true);
                        break;
                    case XamarinPageType.SeatingChartView:
                        await PagesFactory.PushAsync<SeatingChartView>(true);
                        break;
                    case XamarinPageType.SeatingChartViewNoCache:
                        // This pushes the same class as SeatingChartView but forwards cachePages,
                        // so with the default of true the two values behave alike.
                        await PagesFactory.PushAsync<SeatingChartView>(cachePages);
                        break;
                    case XamarinPageType.SettingsEditor:
                        await PagesFactory.PushAsync<SettingsEditor>(true);
                        break;
                    case XamarinPageType.SettleOrderPage:
                        // Settlement pages each have phone and tablet classes; the manual credit
                        // and cash/bank ones for both idioms live in the SettleOrderTablet
                        // namespace.
                        if (IsPhone())
                            await PagesFactory.PushAsync<SettleOrderPage_Phone>(true);
                        else
                            await PagesFactory.PushAsync<SettleOrderPage>(true);
                        break;
                    case XamarinPageType.SettleOrderCashPage:
                    // Cash and bank settlement share one case and one page class per idiom.
                    case XamarinPageType.SettleOrderBankPage:
                        if (IsPhone())
                            await PagesFactory.PushAsync<LanviVel.Views.OrderEntry.SettleOrderTablet.SettleOrderCashBankPage_Phone>(true);
                        else
                            await PagesFactory.PushAsync<LanviVel.Views.OrderEntry.SettleOrderTablet.SettleOrderCashBankPage>(true);
                        break;
                    case XamarinPageType.SettleOrderManualCreditPage:
                        if (IsPhone())
                            await PagesFactory.PushAsync<LanviVel.Views.OrderEntry.SettleOrderTablet.SettleOrderManualCreditPage_Phone>(true);
                        else
                            await PagesFactory.PushAsync<LanviVel.Views.OrderEntry.SettleOrderTablet.SettleOrderManualCreditPage>(true);
                        break;
                    case XamarinPageType.SettleOrderConfirmationView:
                        await PagesFactory.PushAsync<SettleOrderConfirmationView>(true);
                        break;
                    case XamarinPageType.SplitByGuestPage:
                        // Each split page follows the same idiom split and passes true.
                        if (IsPhone())
                            await PagesFactory.PushAsync<SplitByGuestPage_Phone>(true);
                        else
                            await PagesFactory.PushAsync<SplitByGuestPage>(true);
                        break;
                    case XamarinPageType.SplitEvenPage:
                        if (IsPhone())
                            await PagesFactory.PushAsync<SplitEvenPage_Phone>(true);
                        else
                            await PagesFactory.PushAsync<SplitEvenPage>(true);
                        break;
                    case XamarinPageType.SplitMethodsPage:
                        if (IsPhone())
                            await PagesFactory.PushAsync<SplitMethodsPage_Phone>(true);
                        else
                            await PagesFactory.PushAsync<SplitMethodsPage>(true);
                        break;
                    case XamarinPageType.TimeClockPage:
                        // The time clock pages have no phone variants; each value opens one class
                        // on every idiom.
                        await PagesFactory.PushAsync<TimeClockPage>(true);
                        break;
                    case XamarinPageType.TimeClockCashDrawersPage:
                        await PagesFactory.PushAsync<TimeClockCashDrawersPage>(true);
                        break;
                    case XamarinPageType.TimeClockCashGratuitiesPage:
                        await PagesFactory.PushAsync<TimeClockCashGratuitiesPage>(true);
                        break;
                    case XamarinPageType.TimeClockCurrentStatusPage:
                        await PagesFactory.PushAsync<TimeClockCurrentStatusPage>(true);
                        break;
                    case XamarinPageType.TimeClockJobTypePage:
                        await PagesFactory.PushAsync<TimeClockJobTypePage>(true);
                        break;
                    case XamarinPageType.TimeClockReportPage:
                        await PagesFactory.PushAsync<TimeClockReportPage>(true);
                        break;
                    case XamarinPageType.TransferView:
                        // The transfer and retail inventory views have no phone variants either.
                        await PagesFactory.PushAsync<TransferView>(true);
                        break;
                    case XamarinPageType.VerifyRetailInventoryView:
                        await PagesFactory.PushAsync<Views.OrderEntry.VerifyRetailInventoryView>(true);
                        break;
                }
                // Reached after any matched push, and also when no case matched.
                return true;
            }
            catch (Exception ex)
            {
                // IsPhone catches its own errors, so this catch covers container lookups, view
                // model setup and the pushes.
                Crashes.TrackError(ex);
                // false is also returned when view model preparation fails before any push has
                // started.
                return false;
            }
        }

        /// <summary>
        /// Handles only CustomerInfo, CustomerInfoFieldsPage and the two modifiers values; any
        /// other value removes nothing and still returns true.
        /// </summary>
        public static async Task<bool> ProcessXamarinRemovePageMessage(XamarinPageType pageType)
        {
            try
            {
                switch (pageType)
                {
                    case XamarinPageType.CustomerInfo:
                        // The idiom check mirrors the push path, so the removal names the same
                        // page class that was pushed.
                        if (IsPhone())
                            PagesFactory.RemoveAsync<CustomerInfoPage_Phone>();
                        else
                            PagesFactory.RemoveAsync<CustomerInfoPage>();
                        break;
                    case XamarinPageType.CustomerInfoFieldsPage:
                        if (IsPhone())
                            PagesFactory.RemoveAsync<CustomerInfoFieldsPage_Phone>();
                        else
                            PagesFactory.RemoveAsync<LanviVel.Views.CustomerInfo.CustomerInfoFieldsPage>();
                        break;
                    // Both modifiers values map to one page class per idiom, as on the push side,
                    // so either value removes the same page.
                    case XamarinPageType.ModifiersPage:
                    case XamarinPageType.AsyncModifyModifiersPage:
                        if (IsPhone())
                        {
                            PagesFactory.RemoveAsync<ModifiersPage_Phone>();
                        }
                        else
                        {
                            PagesFactory.RemoveAsync<ModifiersPage>();
                        }
                        break;
                }
                // true only means that no exception reached this method.
                return true;
            }
            catch (Exception ex)
            {
                // Any exception raised while choosing or removing the page ends here and gives
                // false.
                Crashes.TrackError(ex);
                return false;
            }
        }
    }
}
