#pragma warning disable
using System;
using System.CodeDom.Compiler;
using System.Diagnostics;
using System.Timers;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class OrderType : INotifyPropertyChanged
    {
        /// <summary>
        /// The OrderTypeId of call-center orders; the orders list filters them by the same code, 77.
        /// </summary>
        public const int Call_Center = 77;

        private string _orderType1;

        private bool? _disable;

        private bool _disableLocal;

        private int? _buttonPosition;

        private bool? _chargeTakeoutContainers;

        private int? _defaultMenuCategoryId;

        private bool? _printSuggestedGratuities;

        private bool? _rewardsPrompt;

        private bool? _loyaltyCardPrompt;

        private string _surchargeText;

        private int? _surchargeType;

        private double? _surchargeAmount;

        private int _surchargeTaxRateId;

        private bool? _mandatoryGratuity;

        private int? _minimumGuestsForGratuity;

        private double? _gratuityAmount;

        private bool? _includeTaxInGratuityCalculation;

        private bool? _excludeDiscountFromMandatoryGratuity;

        private bool? _autoPrintReceipt;

        private bool? _printLargeTicketIdAtBottom;

        private bool? _printLabels;

        private bool? _forceBeverageSelection;

        private bool? _useExactChangeForCash;

        private bool? _stayOnOrderEntryScreen;

        private bool? _showRooms;

        private bool? _guestAssignmentEnabled;

        private bool? _showGuestSelect;

        private bool? _showCustomerInfo;

        private bool? _showDeliveryZones;

        private bool? _showPhoneNumber;

        private bool? _qsCustomerNamePrompt;

        private bool? _barMenuTaxIncluded;

        private bool? _nonTaxable;

        private string _remoteDisplayColor;

        private string _remoteDisplayTextColor;

        private bool? _includeInMinimumTipDeclaration;

        private bool? _callCenterEnabled;

        private int _orderTypeId;

        private bool? _printBlockLettersTop;

        private bool? _printBlockLettersBottom;

        private bool? _printBlockLettersRemoteTop;

        private bool? _printBlockLettersRemoteBottom;

        private bool? _printTicketItemCount;

        private bool? _srmCounterMode;

        private int? _buttonImageId;

        private int? _startupCategories;

        private bool? _taxInclusive;

        private Guid _rowGuid;

        private bool? _isSynced;

        private string _storeId;

        private string _merchantId;

        private string _orderTypeIconData;

        private string _gratuityAmountPercentText;

        private string _gratuityMinimumGuestText;

        private string _includeTaxInGratuityCalculationText;

        private string _excludeDiscountFromMandatoryGratuityText;

        public OrderType()
        {
            StayOnOrderEntryScreen = false;
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Column("OrderType")]
        [StringLength(50)]
        [Category("General Settings")]
        [Display(Name = "Order Type Name", Description = "The order type name appears on the main screen button, order entry screen, customer receipt, prep ticket and remote display")]
        public string OrderType1
        {
            get
            {
                return _orderType1;
            }
            set
            {
                if (string.Equals(_orderType1, value, StringComparison.Ordinal))
                {
                    return;
                }
                _orderType1 = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(OrderType1)));
            }
        }

        [Category("General Settings")]
        [Display(Name = "Hide Button At All Stations", Description = "The order type will not appear on the main screen and will not be available on the order entry screen")]
        public bool? Disable
        {
            get
            {
                return _disable;
            }
            set
            {
                if (_disable == value)
                {
                    return;
                }
                _disable = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Disable)));
            }
        }

        [NotMapped]
        [Category("General Settings")]
        [Display(Name = "Hide Button At This Station", Description = "The order type will not appear on the main screen and will not be available on the order entry screen at this pos station")]
        public bool DisableLocal
        {
            get
            {
                return _disableLocal;
            }
            set
            {
                if (_disableLocal == value)
                {
                    return;
                }
                _disableLocal = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(DisableLocal)));
            }
        }

        [Category("General Settings")]
        [Display(Name = "Button Position", Description = "Ddetermines the sort order of the button on the main screen")]
        public int? ButtonPosition
        {
            get
            {
                return _buttonPosition;
            }
            set
            {
                if (_buttonPosition == value)
                {
                    return;
                }
                _buttonPosition = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ButtonPosition)));
            }
        }

        [Category("General Settings")]
        [Display(Name = "Charge Takeout Containers", Description = "Charge for takeout containers. The container charge is set for each menu item in the Container Charge field.")]
        public bool? ChargeTakeoutContainers
        {
            get
            {
                return _chargeTakeoutContainers;
            }
            set
            {
                if (_chargeTakeoutContainers == value)
                {
                    return;
                }
                _chargeTakeoutContainers = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ChargeTakeoutContainers)));
            }
        }

        [Category("General Settings")]
        [Display(Name = "Default Menu Category", Description = "Select the menu category that appears on the order entry screen immediately after an order with this order type is started or recalled")]
        public int? DefaultMenuCategoryId
        {
            get
            {
                return _defaultMenuCategoryId;
            }
            set
            {
                if (_defaultMenuCategoryId == value)
                {
                    return;
                }
                _defaultMenuCategoryId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(DefaultMenuCategoryId)));
            }
        }

        [Category("General Settings")]
        [Display(Name = "Print Recommended Gratuities", Description = "Print recommended gratuities on the customer receipt")]
        public bool? PrintSuggestedGratuities
        {
            get
            {
                return _printSuggestedGratuities;
            }
            set
            {
                if (_printSuggestedGratuities == value)
                {
                    return;
                }
                _printSuggestedGratuities = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintSuggestedGratuities)));
            }
        }

        [Category("General Settings")]
        [Display(Name = "Rewards Prompt", Description = "Display the rewards qr code prompt immediately after the order type is selected")]
        public bool? RewardsPrompt
        {
            get
            {
                return _rewardsPrompt;
            }
            set
            {
                if (_rewardsPrompt == value)
                {
                    return;
                }
                _rewardsPrompt = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(RewardsPrompt)));
            }
        }

        [Category("General Settings")]
        [Display(Name = "Loyalty Card Prompt", Description = "Display the loyalty card prompt immediately after the order type is selected")]
        public bool? LoyaltyCardPrompt
        {
            get
            {
                return _loyaltyCardPrompt;
            }
            set
            {
                if (_loyaltyCardPrompt == value)
                {
                    return;
                }
                _loyaltyCardPrompt = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(LoyaltyCardPrompt)));
            }
        }

        [StringLength(50)]
        [Category("Surcharges")]
        [Display(Name = "Surcharge Text", Description = "Text that prints on the surcharge order line item")]
        public string SurchargeText
        {
            get
            {
                return _surchargeText;
            }
            set
            {
                if (string.Equals(_surchargeText, value, StringComparison.Ordinal))
                {
                    return;
                }
                _surchargeText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(SurchargeText)));
            }
        }

        [Category("Surcharges")]
        [Display(Name = "Surcharge Type", Description = "Select either Percentage Or Fixed to determine the surcharge method")]
        public int? SurchargeType
        {
            get
            {
                return _surchargeType;
            }
            set
            {
                if (_surchargeType == value)
                {
                    return;
                }
                _surchargeType = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(SurchargeType)));
            }
        }

        [Category("Surcharges")]
        [Display(Name = "Surcharge Amount", Description = "When using the Percentage surcharge type, enter a decimal value; when using Fixed surcharges enter a dollar amount.")]
        public double? SurchargeAmount
        {
            get
            {
                return _surchargeAmount;
            }
            set
            {
                if (Nullable.Equals(_surchargeAmount, value))
                {
                    return;
                }
                _surchargeAmount = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(SurchargeAmount)));
            }
        }

        [Category("Surcharges")]
        [Display(Name = "Surcharge Tax Rate", Description = "Select the tax rate To apply To the surcharge")]
        public int SurchargeTaxRateId
        {
            get
            {
                return _surchargeTaxRateId;
            }
            set
            {
                if (_surchargeTaxRateId == value)
                {
                    return;
                }
                _surchargeTaxRateId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(SurchargeTaxRateId)));
            }
        }

        [Category("Mandatory Gratuity")]
        [Display(Name = "Enable Mandatory Gratuity", Description = "Check box to automatically apply a mandatory gratuity to the order")]
        public bool? MandatoryGratuity
        {
            get
            {
                return _mandatoryGratuity;
            }
            set
            {
                if (_mandatoryGratuity == value)
                {
                    return;
                }
                _mandatoryGratuity = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(MandatoryGratuity)));
            }
        }

        [Category("Mandatory Gratuity")]
        [Display(Name = "Minimum Guests For Gratuity", Description = "Select the minimum number of guests before the mandatory gratuity is applied")]
        public int? MinimumGuestsForGratuity
        {
            get
            {
                return _minimumGuestsForGratuity;
            }
            set
            {
                if (_minimumGuestsForGratuity == value)
                {
                    return;
                }
                _minimumGuestsForGratuity = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(MinimumGuestsForGratuity)));
            }
        }

        [Category("Mandatory Gratuity")]
        [Display(Name = "Gratuity Amount", Description = "Enter the mandatory gratuity amount as a percentage")]
        public double? GratuityAmount
        {
            get
            {
                return _gratuityAmount;
            }
            set
            {
                if (Nullable.Equals(_gratuityAmount, value))
                {
                    return;
                }
                _gratuityAmount = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(GratuityAmount)));
            }
        }

        [Category("Mandatory Gratuity")]
        [Display(Name = "Include Tax In Gratuity Calculation", Description = "Check the box if the mandatory gratuity is calculated on the order total including tax. This setting has no effect when VAT tax is in use.")]
        public bool? IncludeTaxInGratuityCalculation
        {
            get
            {
                return _includeTaxInGratuityCalculation;
            }
            set
            {
                if (_includeTaxInGratuityCalculation == value)
                {
                    return;
                }
                _includeTaxInGratuityCalculation = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IncludeTaxInGratuityCalculation)));
            }
        }

        [Category("Mandatory Gratuity")]
        [Display(Name = "Exclude Discount From Mandatory Gratuity", Description = "Check the box to apply the mandatory gratuity to the subtotal before discounts are applied")]
        public bool? ExcludeDiscountFromMandatoryGratuity
        {
            get
            {
                return _excludeDiscountFromMandatoryGratuity;
            }
            set
            {
                if (_excludeDiscountFromMandatoryGratuity == value)
                {
                    return;
                }
                _excludeDiscountFromMandatoryGratuity = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ExcludeDiscountFromMandatoryGratuity)));
            }
        }

        [Category("Customer Receipt")]
        [Display(Name = "Auto Print Receipt", Description = "Check the box to automatically print receipt each time an order is submitted")]
        public bool? AutoPrintReceipt
        {
            get
            {
                return _autoPrintReceipt;
            }
            set
            {
                if (_autoPrintReceipt == value)
                {
                    return;
                }
                _autoPrintReceipt = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(AutoPrintReceipt)));
            }
        }

        [Category("Prep Tickets")]
        [Display(Name = "Print 3-Digit Order Number At Bottom", Description = "Check the box to print a large 3-digit order number at the bottom of the prep ticket For example, order number 12345 will appear as ORDER 345.")]
        public bool? PrintLargeTicketIdAtBottom
        {
            get
            {
                return _printLargeTicketIdAtBottom;
            }
            set
            {
                if (_printLargeTicketIdAtBottom == value)
                {
                    return;
                }
                _printLargeTicketIdAtBottom = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintLargeTicketIdAtBottom)));
            }
        }

        [Category("Label Printers")]
        [Display(Name = "Print Labels", Description = "Order items with one or more label printer enabled will be sent to label printers when the order is submitted.")]
        public bool? PrintLabels
        {
            get
            {
                return _printLabels;
            }
            set
            {
                if (_printLabels == value)
                {
                    return;
                }
                _printLabels = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintLabels)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Enforce Beverage Selection", Description = "Check the box to force the user to enter a drink order for each guest before the order can be submitted. Select the mandatory beverage category in Main Settings | Order Entry Screen.")]
        public bool? ForceBeverageSelection
        {
            get
            {
                return _forceBeverageSelection;
            }
            set
            {
                if (_forceBeverageSelection == value)
                {
                    return;
                }
                _forceBeverageSelection = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ForceBeverageSelection)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Use Exact Change For Cash", Description = "The order will be settled automatically using the cash payment method and the user will remain on the order entry screen (after the order is submitted). This feature is useful for pos stations located at the bar.")]
        public bool? UseExactChangeForCash
        {
            get
            {
                return _useExactChangeForCash;
            }
            set
            {
                if (_useExactChangeForCash == value)
                {
                    return;
                }
                _useExactChangeForCash = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(UseExactChangeForCash)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Stay On Order Entry Screen", Description = "If the box is checked, the user will remain on the order entry screen after the order is submitted, or return to the order entry screen after the order is settled using the Cash, Credit or Settle buttons. This feature is useful for retail establishments, fast food restaurants or other businesses where the customer orders at the counter.")]
        public bool? StayOnOrderEntryScreen
        {
            get
            {
                return _stayOnOrderEntryScreen;
            }
            set
            {
                if (_stayOnOrderEntryScreen == value)
                {
                    return;
                }
                _stayOnOrderEntryScreen = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(StayOnOrderEntryScreen)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Show Menu Items", Description = "Check the box to show the menu on the order entry screen for this order type.")]
        public bool? ShowMenuItems
        {
            get
            {
                return showMenuItems;
            }
            set
            {
                if (showMenuItems == value)
                {
                    return;
                }
                showMenuItems = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ShowMenuItems)));
            }
        }
        private bool? showMenuItems;

        [Category("Order Entry")]
        [Display(Name = "Show Seating Chart", Description = "The user will prompted to select a table immediately after the order type button is selected on the main screen")]
        public bool? ShowRooms
        {
            get
            {
                return _showRooms;
            }
            set
            {
                if (_showRooms == value)
                {
                    return;
                }
                _showRooms = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ShowRooms)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Guest Assignment Enabled", Description = "If the box is checked, each order item is assigned to the selected guest. This feature is useful for fine dining restaurants where multiple servers may delivery items to a single table. Both the customer receipt and prep ticket group items by guest. This feature must be enabled to allow the user to create separate orders for each guest. See the Split order topic for addition details.")]
        public bool? GuestAssignmentEnabled
        {
            get
            {
                return _guestAssignmentEnabled;
            }
            set
            {
                if (_guestAssignmentEnabled == value)
                {
                    return;
                }
                _guestAssignmentEnabled = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(GuestAssignmentEnabled)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Enter Number Of Guests", Description = "The server is prompted to enter the number of guests after the table is selected on the seating chart")]
        public bool? ShowGuestSelect
        {
            get
            {
                return _showGuestSelect;
            }
            set
            {
                if (_showGuestSelect == value)
                {
                    return;
                }
                _showGuestSelect = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ShowGuestSelect)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Show Customer Info", Description = "The user will be prompted to enter the customer address immediately after the order type is selected.")]
        public bool? ShowCustomerInfo
        {
            get
            {
                return _showCustomerInfo;
            }
            set
            {
                if (_showCustomerInfo == value)
                {
                    return;
                }
                _showCustomerInfo = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ShowCustomerInfo)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Show Delivery Zones", Description = "The user will be prompted to enter the customer phone number immediately after the order type is selected.")]
        public bool? ShowDeliveryZones
        {
            get
            {
                return _showDeliveryZones;
            }
            set
            {
                if (_showDeliveryZones == value)
                {
                    return;
                }
                _showDeliveryZones = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ShowDeliveryZones)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Show Phone Number", Description = "The user will be prompted to enter the customer phone number using the on-screen number pad after the order type is selected. This feature can be disabled if using a keyboard. Note that all transactions that require saving customer details must have a phone number assigned.")]
        public bool? ShowPhoneNumber
        {
            get
            {
                return _showPhoneNumber;
            }
            set
            {
                if (_showPhoneNumber == value)
                {
                    return;
                }
                _showPhoneNumber = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ShowPhoneNumber)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Show Customer Name Prompt", Description = "Show the customer name prompt after the order is submitted. The customer name prints at the top of the order (useful for counter/fast food/quick serve)")]
        public bool? QSCustomerNamePrompt
        {
            get
            {
                return _qsCustomerNamePrompt;
            }
            set
            {
                if (_qsCustomerNamePrompt == value)
                {
                    return;
                }
                _qsCustomerNamePrompt = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(QSCustomerNamePrompt)));
            }
        }

        [Category("Sales Tax")]
        [Display(Name = "Bar Menu Tax Included", Description = "Bar menu items have tax included (for restaurants that collect sales tax on bar menu items ordered in the dining area but do not charge sales tax on items ordered at the bar)")]
        public bool? BarMenuTaxIncluded
        {
            get
            {
                return _barMenuTaxIncluded;
            }
            set
            {
                if (_barMenuTaxIncluded == value)
                {
                    return;
                }
                _barMenuTaxIncluded = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(BarMenuTaxIncluded)));
            }
        }

        [Category("Sales Tax")]
        [Display(Name = "Non Taxable", Description = "Set the entire order to be tax-exempt")]
        public bool? NonTaxable
        {
            get
            {
                return _nonTaxable;
            }
            set
            {
                if (_nonTaxable == value)
                {
                    return;
                }
                _nonTaxable = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(NonTaxable)));
            }
        }

        [Category("Remote Display")]
        [Display(Name = "Remote Display Background Color", Description = "Background color to use in the order info header on the remote display monitors and the order information window on the order entry screen")]
        public string RemoteDisplayColor
        {
            get
            {
                return _remoteDisplayColor;
            }
            set
            {
                if (string.Equals(_remoteDisplayColor, value, StringComparison.Ordinal))
                {
                    return;
                }
                _remoteDisplayColor = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(RemoteDisplayColor)));
            }
        }

        [Category("Remote Display")]
        [Display(Name = "Remote Display Text Color", Description = "Text color to use in the order info header on the remote display monitors and the order information window on the order entry screen")]
        public string RemoteDisplayTextColor
        {
            get
            {
                return _remoteDisplayTextColor;
            }
            set
            {
                if (string.Equals(_remoteDisplayTextColor, value, StringComparison.Ordinal))
                {
                    return;
                }
                _remoteDisplayTextColor = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(RemoteDisplayTextColor)));
            }
        }

        [Category("Time Clock")]
        [Display(Name = "Include In Minimum Tip Declaration", Description = "Uncheck the box to exclude orders of this type when calculating the minimum gratuity declaration on the time clock screen.")]
        public bool? IncludeInMinimumTipDeclaration
        {
            get
            {
                return _includeInMinimumTipDeclaration;
            }
            set
            {
                if (_includeInMinimumTipDeclaration == value)
                {
                    return;
                }
                _includeInMinimumTipDeclaration = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IncludeInMinimumTipDeclaration)));
            }
        }

        [Category("Call Center")]
        [Display(Name = "Display at Call Center", Description = "")]
        public bool? CallCenterEnabled
        {
            get
            {
                return _callCenterEnabled;
            }
            set
            {
                if (_callCenterEnabled == value)
                {
                    return;
                }
                _callCenterEnabled = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(CallCenterEnabled)));
            }
        }

        [Key]
        [ReadOnly(true)]
        [Category("Reporting")]
        [Display(Name = "Id", Description = "Read-only unique identifier used for custom sql queries and reports")]
        public int OrderTypeId
        {
            get
            {
                return _orderTypeId;
            }
            set
            {
                if (_orderTypeId == value)
                {
                    return;
                }
                _orderTypeId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(OrderTypeId)));
            }
        }

        public bool? PrintBlockLettersTop
        {
            get
            {
                return _printBlockLettersTop;
            }
            set
            {
                if (_printBlockLettersTop == value)
                {
                    return;
                }
                _printBlockLettersTop = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintBlockLettersTop)));
            }
        }

        public bool? PrintBlockLettersBottom
        {
            get
            {
                return _printBlockLettersBottom;
            }
            set
            {
                if (_printBlockLettersBottom == value)
                {
                    return;
                }
                _printBlockLettersBottom = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintBlockLettersBottom)));
            }
        }

        public bool? PrintBlockLettersRemoteTop
        {
            get
            {
                return _printBlockLettersRemoteTop;
            }
            set
            {
                if (_printBlockLettersRemoteTop == value)
                {
                    return;
                }
                _printBlockLettersRemoteTop = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintBlockLettersRemoteTop)));
            }
        }

        public bool? PrintBlockLettersRemoteBottom
        {
            get
            {
                return _printBlockLettersRemoteBottom;
            }
            set
            {
                if (_printBlockLettersRemoteBottom == value)
                {
                    return;
                }
                _printBlockLettersRemoteBottom = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintBlockLettersRemoteBottom)));
            }
        }

        public bool? PrintTicketItemCount
        {
            get
            {
                return _printTicketItemCount;
            }
            set
            {
                if (_printTicketItemCount == value)
                {
                    return;
                }
                _printTicketItemCount = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintTicketItemCount)));
            }
        }

        public bool? SRMCounterMode
        {
            get
            {
                return _srmCounterMode;
            }
            set
            {
                if (_srmCounterMode == value)
                {
                    return;
                }
                _srmCounterMode = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(SRMCounterMode)));
            }
        }

        public int? ButtonImageId
        {
            get
            {
                return _buttonImageId;
            }
            set
            {
                if (_buttonImageId == value)
                {
                    return;
                }
                _buttonImageId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ButtonImageId)));
            }
        }

        public int? StartupCategories
        {
            get
            {
                return _startupCategories;
            }
            set
            {
                if (_startupCategories == value)
                {
                    return;
                }
                _startupCategories = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(StartupCategories)));
            }
        }

        public bool? TaxInclusive
        {
            get
            {
                return _taxInclusive;
            }
            set
            {
                if (_taxInclusive == value)
                {
                    return;
                }
                _taxInclusive = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(TaxInclusive)));
            }
        }

        public Guid RowGuid
        {
            get
            {
                return _rowGuid;
            }
            set
            {
                if (_rowGuid == value)
                {
                    return;
                }
                _rowGuid = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(RowGuid)));
            }
        }

        public bool? IsSynced
        {
            get
            {
                return _isSynced;
            }
            set
            {
                if (_isSynced == value)
                {
                    return;
                }
                _isSynced = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IsSynced)));
            }
        }

        [NotMapped]
        public string StoreId
        {
            get
            {
                return _storeId;
            }
            set
            {
                if (string.Equals(_storeId, value, StringComparison.Ordinal))
                {
                    return;
                }
                _storeId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(StoreId)));
            }
        }

        [NotMapped]
        public string MerchantId
        {
            get
            {
                return _merchantId;
            }
            set
            {
                if (string.Equals(_merchantId, value, StringComparison.Ordinal))
                {
                    return;
                }
                _merchantId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(MerchantId)));
            }
        }

        [NotMapped]
        public string OrderTypeIconData
        {
            get
            {
                return _orderTypeIconData;
            }
            set
            {
                if (string.Equals(_orderTypeIconData, value, StringComparison.Ordinal))
                {
                    return;
                }
                _orderTypeIconData = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(OrderTypeIconData)));
            }
        }

        [NotMapped]
        public string GratuityAmountPercentText
        {
            get
            {
                return _gratuityAmountPercentText;
            }
            set
            {
                if (string.Equals(_gratuityAmountPercentText, value, StringComparison.Ordinal))
                {
                    return;
                }
                _gratuityAmountPercentText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(GratuityAmountPercentText)));
            }
        }

        [NotMapped]
        public string GratuityMinimumGuestText
        {
            get
            {
                return _gratuityMinimumGuestText;
            }
            set
            {
                if (string.Equals(_gratuityMinimumGuestText, value, StringComparison.Ordinal))
                {
                    return;
                }
                _gratuityMinimumGuestText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(GratuityMinimumGuestText)));
            }
        }

        [NotMapped]
        public string IncludeTaxInGratuityCalculationText
        {
            get
            {
                return _includeTaxInGratuityCalculationText;
            }
            set
            {
                if (string.Equals(_includeTaxInGratuityCalculationText, value, StringComparison.Ordinal))
                {
                    return;
                }
                _includeTaxInGratuityCalculationText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IncludeTaxInGratuityCalculationText)));
            }
        }

        [NotMapped]
        public string ExcludeDiscountFromMandatoryGratuityText
        {
            get
            {
                return _excludeDiscountFromMandatoryGratuityText;
            }
            set
            {
                if (string.Equals(_excludeDiscountFromMandatoryGratuityText, value, StringComparison.Ordinal))
                {
                    return;
                }
                _excludeDiscountFromMandatoryGratuityText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ExcludeDiscountFromMandatoryGratuityText)));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        [GeneratedCode("PropertyChanged.Fody", "4.1.0.0")]
        [DebuggerNonUserCode]
        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            PropertyChangedEventHandler propertyChangedEventHandler = PropertyChanged;
            if (propertyChangedEventHandler != null)
            {
                propertyChangedEventHandler(this, eventArgs);
            }
        }
    }
}
