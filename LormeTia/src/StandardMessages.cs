/*
 * Groups the message types that windows and pages pass to each other as public classes nested in
 * StandardMessages, so senders write StandardMessages.Logout and so on. Many carry no data at all,
 * so the type itself is the whole signal; the rest carry ids, flags or text. Most string
 * properties start as empty strings, and three reference properties are pre-built, so receivers
 * only meet null where a sender assigns it or a property has no initializer. Two enums name the
 * lazily loaded windows and the navigable pages, and the page enum adds alias names that share
 * values with the pages they point to. XamarinPushMessage is the only type with a constructor, and
 * it turns page caching on by default.
 */
using System;
using System.Collections.Generic;

namespace LormeTia
{
    /// <summary>
    /// Serves only as a container: it has no fields or methods of its own, and code outside reaches
    /// each nested type as StandardMessages.TypeName, so a short name here does not clash with a
    /// type of the same name elsewhere.
    /// </summary>
    public class StandardMessages
    {
        #region Login Window

        // send this to the other windows when a user logs in sucessfully
        public class UserLogin
        {
            /// <summary>
            /// Carries only the id of the user who logged in; an unset value reads as 0.
            /// </summary>
            public int UserId { get; set; }
        }

        #endregion

        #region ComputerMonitor

        public class UpdateSeatingChartId
        {
            public int SeatingChartId { get; set; }
        }

        #endregion

        #region MainWindow

        /// <summary>
        /// Empty: the type itself is the signal, and there is nothing to read off an instance.
        /// </summary>
        public class Logout
        {
        }

        #endregion

        #region OrderInfoOptions

        public class ShowCustomerInfoScreen
        {
        }

        #endregion

        #region MainWindow

        /// <summary>
        /// Regions with the same name (MainWindow, OrderEntry, OrdersList, CustomerInfo,
        /// ComputerMonitor) appear more than once; regions only fold code in the editor, so this
        /// grouping has no effect on the types.
        /// </summary>
        public class ServiceCheck
        {
        }

        #endregion

        #region OrderTypeSelection

        public class OrderTypeSelected
        {
            /// <summary>
            /// Starts as a new OrderType, so a message sent without setting it still carries an
            /// object instead of null; a sender can still assign null explicitly.
            /// </summary>
            public OrderType OrderType { get; set; } = new OrderType();
        }

        #endregion

        #region OrderEntry

        // send this to OrderEntry from various windows ( OrdersList / Startorder etc)
        public class StartOrder
        {
            /// <summary>
            /// Pre-built StartOrderArgs instance, so a message created without setting it carries
            /// an object holding whatever StartOrderArgs defaults to.
            /// </summary>
            public StartOrderArgs StartOrderArgs { get; set; } = new StartOrderArgs();
        }

        public class SetPermissionAndLoadRoom
        {
            public int OrderTypeId { get; set; }
            public bool CalledFromOrderEntryScreen { get; set; }
        }

        public class OrderEntrySearchMessage
        {
            public string SearchQuery { get; set; } = "";
        }

        #endregion

        #region OrdersList

        // requests the list to fill out servers etc
        public class GetPrepPrinterMappingMessage
        {
        }

        // request CombineOrder form active.
        public class ShowCombineOrder
        {
            /// <summary>
            /// Spelled orderId in lower case, unlike the OrderId on the neighbouring order
            /// messages, so code that reads it must use this exact name.
            /// </summary>
            public int orderId { get; set; }
        }

        public class TimeBasedClockUpdateTimeMessage
        {
        }

        public class DiscountsScrollIntoViewMessage
        {
        }


        #endregion

        #region SeatingChartReservations

        public class SeatingChartRecallMessage
        {
            public int OrderId { get; set; }
        }

        public class ReservationsStartOverMessage
        {
            public Enums.ReservationType ReservationType { get; set; }
            /// <summary>
            /// Has no initializer, so it is null unless the sender sets it.
            /// </summary>
            public SeatingChart SelectedSeatingChart { get; set; }
        }

        #endregion

        #region LicenseWindow

        public class SetLicenseButtonMessage
        {
        }

        #endregion

        #region ReservationsWindows

        public class UpdateReservationMessage
        {
            public Enums.eOnScreenKeyboardType OnScreenKeyboardType { get; set; }
            public string Value { get; set; } = "";
        }

        /// <summary>
        /// The only payload is declared nullable and has no default, so receivers get null unless
        /// the sender sets it.
        /// </summary>
        public class SeatingChartOrderActionMessage
        {
            // Which Order by id and the action type       
            public OrdersListEventArgs? OrdersListEventArgs { get; set; }
        }


        #endregion

        #region DateSelector

        public class ReservationDateSelectMessage
        {
            public Enums.ReservationDateMode ReservationDateMode { get; set; }
        }

        public class UpdateReservationDateMessage
        {
            public Enums.ReservationDateMode ReservationDateMode { get; set; }
            /// <summary>
            /// Non-nullable, so an unset date arrives as DateTime.MinValue together with whatever
            /// mode is given.
            /// </summary>
            public DateTime ReservationDate { get; set; }
        }

        #endregion

        #region ReservationsSelectTable

        public class ReservationSelectTableMessage
        {
        }

        public class ReservationUpdateTableMessage
        {
            public int SeatingChartId { get; set; }
        }

        #endregion

        #region OrderSearch
        public class OrderLookupPrompt
        {
        }

        public class OrderLookup
        {
            /// <summary>
            /// The order id travels as text here, not as the int used by RecallOrderMessage, so any
            /// conversion to a number happens outside this type.
            /// </summary>
            public string OrderId { get; set; } = "";
        }

        public class RecallOrderMessage
        {
            public int OrderId { get; set; }
        }

        #endregion

        #region Util Classes

        /// <summary>
        /// Three display strings for an alert; each starts empty, so an unset Button sends an empty
        /// label rather than null.
        /// </summary>
        public class DisplayAlert
        {
            public string Title { get; set; } = "";

            public string Message { get; set; } = "";

            public string Button { get; set; } = "";
        }

        /// <summary>
        /// Asks the view to open the on-screen number pad; the limits travel unchecked.
        /// </summary>
        public class DisplayNumberPadMessageInfo
        {
            public Enums.OnScreenNumberPadType OnScreenNumberPadType { get; set; }
            /// <summary>
            /// Has no initializer, so it is null unless set, unlike the strings in DisplayAlert;
            /// MinimumAmount and MaximumAmount both default to 0.
            /// </summary>
            public string HeaderText { get; set; }
            public double MaximumAmount { get; set; }
            public double MinimumAmount { get; set; }
            public bool IsCurrency { get; set; }
        }

        /// <summary>
        /// Asks the view to open the on-screen keyboard; the order id and receipt flag are for
        /// whoever handles the entered text.
        /// </summary>
        public class DisplayKeyboardMessageInfo
        {
            public Enums.eOnScreenKeyboardType OnScreenKeyboardType { get; set; }
            /// <summary>
            /// HeaderText, SelectedItemGUID and ExistingText have no initializer and start null;
            /// ItemNameMaximumLength defaults to 0 when not set.
            /// </summary>
            public string HeaderText { get; set; }
            public int ItemNameMaximumLength { get; set; }
            public string SelectedItemGUID { get; set; }
            public string ExistingText { get; set; }
            public int OrderId { get; set; }
            public bool PrintCustomerReceipt { get; set; }
        }

        #endregion

        #region StationIdNotSetWindow

        public class StationIdSettingFinished
        {
        }

        #endregion

        #region WelteLix.Pages.MainWindow
        public class FocusMainWindowMessage
        {

        }
        #endregion

        #region OrdersList
        public class OrdersListHideCenterScreensMessage
        {

        }
        #endregion

        #region CustomerInfo

        public class HideCustomerInfoScreen
        {

        }

        /// <summary>
        /// Carries the customer choice and order context in one message; each int defaults to 0 and
        /// each flag to false, so a sender that skips DeliveryZoneId or LoyaltyCardId sends 0 for
        /// it.
        /// </summary>
        public class CustomerInfoContinueMessage
        {
            public int CustomerDetailsId { get; set; }
            public int OrderTypeId { get; set; }
            public bool CalledFromOrderEntryScreen { get; set; }
            public bool TaxExempt { get; set; }
            public int DeliveryZoneId { get; set; }
            public int LoyaltyCardId { get; set; }
            public bool IsFromCustomerAccountButton { get; set; }
            public bool CalledFromCallCenterScreen { get; set; }
        }

        public class CustomerInfoSetOrderTypeId
        {
            /// <summary>
            /// Also lower case, while CustomerInfoContinueMessage and SetPermissionAndLoadRoom
            /// spell it OrderTypeId.
            /// </summary>
            public int orderTypeId { get; set; }
        }

        public class ShowConnectionSettings
        {
        }
        #endregion

        #region OrderEntry

        public class ShowOrderEntryScreen
        {
        }

        public class ShowSplitMethods
        {
            public int OrderId { get; set; }
        }
        #endregion


        #region Views.RegularItem.ItemModifierVIew
        public class ReloadData
        {

        }

        public class ScrollCustomerInfoElementIntoView
        {          
        }
        #endregion

        #region ConnectionSettings
        public class SyncDataMessage
        {
            public bool IsVisible { get; set; }
        }
        #endregion

        #region CustomerInfo

        public class RewardsCardLookupMessage
        {
            public string SearchType { get; set; } = "";
            public string SearchText { get; set; } = "";
        }

        public class RewardsCardStatusResult
        {
            public bool IsSuccessful { get; set; }
            /// <summary>
            /// Declared nullable with no default; IsSuccessful is a separate flag, and nothing here
            /// forces Card to be set when IsSuccessful is true.
            /// </summary>
            public RewardsCard? Card { get; set; }
        }
        #endregion

        #region ComputerMonitor

        public class LoadSeatingChart
        {
            public int SeatingChartId { get; set; }
        }

        #endregion

        #region OrderEntry

        public class ProgramConcurrencyMessage
        {
            public string Message { get; set; } = "";
        }

        public class ScrollToTopModifierGroups
        {
        }

        public class ScrollToTopModifierItems
        {
        }

        #endregion

        #region SeatingChartDesigner

        public class ServerBank
        {
            public int OrderId { get; set; }
        }

        public class SplitFromSeatingChartMessage
        {
            public int OrderId { get; set; }
        }

        public class CombineFromSeatingChartMessage
        {
            public int OrderId { get; set; }
        }

        public class VoidFromSeatingChartMessage
        {
            public int OrderId { get; set; }
        }

        public class TransferFromSeatingChartMessage
        {
            public int OrderId { get; set; }
        }

        public class AppThemeUpdatedMessage
        {
        }

        public class AppThemeUpdatedBaseViewModelMessage
        {
        }

        #endregion

        #region TabletSettings

        public class HideTabletSettingsMessage
        {
        }

        public class UpdateTabletSettleButtonVisibilityMessage
        {
            public bool IsVisible { get; set; }
        }
        #endregion

        #region Maui

        /// <summary>
        /// Members without an explicit value count up from 0 in order, so AgeVerification is 0 and
        /// SeatingChart is 13; inserting a member above another shifts every later value.
        /// </summary>
        public enum LazyLoadWindowType
        {
            AgeVerification,
            BarTabStart,
            DateTimeSelection,
            Deliveries,
            EmployeeMessages,
            GiftCards,            
            SeatingChartDesigner,
            ThemeEditor,
            UberEats,
            WebOrderStatus,
            CustomerData,
            OrderDetail,
            OrderEntry_SeatingChart,
            SeatingChart,
            /// <summary>
            /// Theme shares ThemeEditor's value 7, so a switch over this enum cannot have a case
            /// for each, and Enum.ToString on that value may return either name.
            /// </summary>
            Theme = ThemeEditor,
        }

        /// <summary>
        /// The first 62 members take implicit values 0 to 61 in order, so BarcodeScanner is 0 and
        /// VerifyRetailInventory is 61; the names after the comment continue from 62 up to
        /// itemListPage at 75, and each later member assigned from another name is an alias sharing
        /// that member's value.
        /// </summary>
        public enum XamarinPageType
        {
            BarcodeScanner,
            BarMenu,
            BarModifiers,
            BarRecipes,
            BarTabLimit,
            Buttons,
            CancelOrder,
            Combine,
            CompOrder,
            ConnectionSettings,
            CreditCards,
            CreditCardsTransactions,
            CustomerInfo,
            CustomerInfoFields,
            CustomerSelect,
            Discounts,
            Gratuity,
            InventoryCount,
            InventoryCountEditor,
            InventoryShrinkage,
            InventoryShrinkageEditor,
            InventoryMain,
            InventoryNewItem,
            InventoryReceive,
            InventoryReceiveEditor,
            Login,
            LoyaltyCard,
            MenuCategories,
            MiscItem,
            Modifiers,
            NewBarTab,
            NewOrder,
            OrderEntry,
            OrderInfo,
            OrderItem,
            OrdersList,
            ProgramInfo,
            RefundConfirmation,
            RegularMenu,
            RemovedItemReasons,
            Retail,
            ReturnToInventory,
            Scale,
            SeatingChartNewOrder,
            SeatingChartChangeTable,
            Settings,
            Settle,
            SettleDebug,
            SettleCashBank,
            SettleManualCredit,
            SettleOrderConfirmation,
            SplitByGuest,
            SplitEven,
            SplitMethods,
            TimeClock,
            TimeClockCashDrawers,
            TimeClockCashGratuities,
            TimeClockCurrentStatus,
            TimeClockJobType,
            TimeClockReport,
            Transfer,
            VerifyRetailInventory,
            // Names that senders and the page factory use for the pages above, and pages only they name.
            AsyncBarGunModal,
            AsyncModifyModifiersPage,
            AsyncRemoveItemReasonPage,
            CustomerDisplayWeight,
            EnterCustomerPhoneNumberScreen,
            GratuitiesOptionsPage,
            GuestCheckItemDetail,
            MiscModifier,
            ProcessOrder,
            SeatingChartView,
            SeatingChartViewNoCache,
            SettleOrderCashPage,
            WifiTerminalPage,
            itemListPage,
            /// <summary>
            /// AboutInfoPage = ProgramInfo gives both names the value 36, so once a message is
            /// built its value cannot tell which name the sender wrote; several aliases, such as
            /// InventoryMainPage and InventoryPage, point at one page.
            /// </summary>
            AboutInfoPage = ProgramInfo,
            BarMenuPage = BarMenu,
            BarModifiersView = BarModifiers,
            BarRecipesView = BarRecipes,
            BarTabLimitView = BarTabLimit,
            BarcodeScannerPage = BarcodeScanner,
            CountScanBarcodePage = BarcodeScanner,
            ButtonsPage = Buttons,
            CancelOrderButtonsView = CancelOrder,
            CashDrawers = TimeClockCashDrawers,
            CashGratuityDeclaration = TimeClockCashGratuities,
            CombineOrdersPage = Combine,
            CompOrderConfirmationView = CompOrder,
            ConnectionPage = ConnectionSettings,
            CreditCardsPage = CreditCards,
            CreditCardsTransactionsPage = CreditCardsTransactions,
            CurrentStatus = TimeClockCurrentStatus,
            Schedule = TimeClockReport,
            CustomerInfoFieldsPage = CustomerInfoFields,
            CustomerSelectPage = CustomerSelect,
            DiscountsPage = Discounts,
            GratuityPage = Gratuity,
            InventoryCountEditorPage = InventoryCountEditor,
            InventoryCountPage = InventoryCount,
            InventoryMainPage = InventoryMain,
            InventoryPage = InventoryMain,
            InventoryNewItemPage = InventoryNewItem,
            InventoryReceiveEditorPage = InventoryReceiveEditor,
            InventoryReceivePage = InventoryReceive,
            InventoryShrinkageEditorPage = InventoryShrinkageEditor,
            InventoryShrinkagePage = InventoryShrinkage,
            LoyaltyCardPage = LoyaltyCard,
            MenuCategoriesPage = MenuCategories,
            MiscItemView = MiscItem,
            ModifiersPage = Modifiers,
            NewBarTabView = NewBarTab,
            OrderEntryPage = OrderEntry,
            OrderInfoPage = OrderInfo,
            OrderItemView = OrderItem,
            /// <summary>
            /// Orders maps to OrderEntry, while OrdersPage maps to NewOrder and ViewOrdersPage maps
            /// to OrdersList, so names that look alike land on different values.
            /// </summary>
            Orders = OrderEntry,
            OrdersListPage = OrdersList,
            OrdersPage = NewOrder,
            ViewOrdersPage = OrdersList,
            PermissionSelection = TimeClockJobType,
            TimeClockJobTypePage = TimeClockJobType,
            RefundConfirmationView = RefundConfirmation,
            RegularMenuPage = RegularMenu,
            RemovedItemReasonsPage = RemovedItemReasons,
            RetailView = Retail,
            ReturnToInventoryView = ReturnToInventory,
            SettingsEditor = Settings,
            SettingsPage = Settings,
            SettleOrderBankPage = SettleCashBank,
            SettleOrderConfirmationView = SettleOrderConfirmation,
            SettleOrderManualCreditPage = SettleManualCredit,
            SettleOrderPage = Settle,
            SplitByGuestPage = SplitByGuest,
            SplitEvenPage = SplitEven,
            SplitMethodsPage = SplitMethods,
            TimeClockPage = TimeClock,
            TimeClockCashDrawersPage = TimeClockCashDrawers,
            TimeClockCashGratuitiesPage = TimeClockCashGratuities,
            TimeClockCurrentStatusPage = TimeClockCurrentStatus,
            TimeClockReportPage = TimeClockReport,
            TransferView = Transfer,
            VerifyRetailInventoryView = VerifyRetailInventory,
            frmCustomer = CustomerInfoFields,
            /// <summary>
            /// SeatingChart is an alias of SeatingChartView (71), not of SeatingChartViewNoCache
            /// (72) or SeatingChartNewOrder; a switch allows one case label per value, so a case
            /// for an alias beside its target fails to compile.
            /// </summary>
            SeatingChart = SeatingChartView,
        }

        // Push pages / push to root also support caching
        // Cached page details
        public class XamarinPushMessage
        {
            /// <summary>
            /// Sets CachePages before any object initializer runs, so new XamarinPushMessage {
            /// PageType = XamarinPageType.Login } caches by default, and new XamarinPushMessage {
            /// CachePages = false } turns caching off.
            /// </summary>
            public XamarinPushMessage()
            {
                CachePages = true;
            }
            public XamarinPageType PageType { get; set; }
            public bool CachePages { get; set; }
        }

        // Clean up a cached page
        public class XamarinRemovePageMessage
        {
            /// <summary>
            /// Uses the same page enum as the push message, so an alias name carries the same value
            /// as the page it points to.
            /// </summary>
            public XamarinPageType PageType { get; set; }
        }

        // Pop
        public class XamarinPopAsyncMessage
        {

        }

        public class MauiPopAsyncMultiMessage
        {
            /// <summary>
            /// A plain int with default 0; nothing here limits its range.
            /// </summary>
            public int PopCount { get; set; }
        }

        // PopToRoot
        public class XamarinPopToRootMessage
        {
        }

        // hide orderentry screen, cleanup order items and go to orders list
        // this occurs the usual way when an order is closed sucessfully
        public class XamarinHideOrderEntryMessage
        {

        }

        // show a snackbar message at the top of the xamarin window
        public class XamarinSnackBarMessage
        {
            /// <summary>
            /// Colours travel as strings with empty defaults; this type does not check their
            /// format.
            /// </summary>
            public string Text { get; set; } = "";
            public string TextColor { get; set; } = "";
            public string BackgroundColor { get; set; } = "";
        }

        // show combine orders ( originally a wpf window see MauiPage.Orders / Combine )
        public class XamarinCombineOrderMessage
        {
            public int OrderId { get; set; }
        }

        // request split methods form active.
        public class XamarinSplitMethodsMessage
        {
            public int OrderId { get; set; }
        }

        public class XamarinSplitEvenMessage
        {
        }

        public class XamarinProgramInfoMessage
        {

        }

        // show a dialog in middle of screen if new release is available
        public class XamarinNewReleaseMessage
        {
            public bool UpdateAvailable { get; set; }
        }

        public class ShowCustomerInfoMapMessage
        {
            public string DestinationAddress { get; set; } = "";
            public string RefreshText { get; set; } = "";
            public string PrintText { get; set; } = "";
            public string FinishedText { get; set; } = "";
        }

        public class ShowCustomerInfoDirectionsMessage
        {
            public string OriginAddress { get; set; } = "";
            public string DestinationAddress { get; set; } = "";
            public string RefreshText { get; set; } = "";
            public string PrintText { get; set; } = "";
            public string FinishedText { get; set; } = "";
        }

        public class SetLoginPasswordMessage
        {
            public string Password { get; set; } = "";
        }

        public class AddOrderNoteMessage
        {

        }

        public class DeliveryZonesScrollIntoViewMessage
        {
        }

        public class CallerIdBoxCallReceivedMessage
        {
            public string Received { get; set; } = "";
            public bool SaveCalls { get; set; }
            public bool ShowPopup { get; set; }
            public Enums.eCallerIDBoxInterface BoxInterface { get; set; }
        }

        public class CallerIdModemCallReceivedMessage
        {
            public bool ShowNotification { get; set; }
            public string Phone { get; set; } = "";
            public string Name { get; set; } = "";
        }

        public class CreditCardTransactionsListScrollToTopMessage
        {
        }

        public class RoomChargeMessage
        {
            public int OrderId { get; set; }
            public double BalanceDue { get; set; }
        }

        public class LazyLoadWindowMessage
        {
            public LazyLoadWindowType LazyLoadWindowType { get; set; }
        }

        public class ShowScaleMessage
        {
            public int RegularItemId { get; set; }
            public string ItemName { get; set; } = "";
            public double Price { get; set; }
        }

        public class GoogleMapsMakeRouteMessage
        {
            public int DriverId { get; set; }
            /// <summary>
            /// Starts as an empty list through target-typed new(), so a message with no stops still
            /// has a list to enumerate; DriverId and Code default to 0.
            /// </summary>
            public List<GoogleMapsAddressInfo> GoogleMapsList { get; set; } = new();
            public int Code { get; set; }
        }

        #endregion

        #region Program

        public class ShutdownMessage
        {
            /// <summary>
            /// A bare int with no enum here; an unset value is 0.
            /// </summary>
            public int ShutdownType { get; set; }
        }

        #endregion

        #region MainWindow

        public class ShowLicenseMessage
        {
        }

        public class ShowStationIdSettingMessage
        {
        }

        #endregion

        #region Permissions_Override

        public class PermissionsOverrideCloseWindowMessage
        {
        }

        public class PermissionsOverrideOpenWindowMessage
        {
            /// <summary>
            /// The only payload, starting empty; the matching close message carries nothing.
            /// </summary>
            public string PermissionName { get; set; } = "";
        }

        #endregion

    }
}
