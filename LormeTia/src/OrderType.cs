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

        private string ard;

        private bool? are;

        private bool arf;

        private int? arg;

        private bool? arh;

        private int? ari;

        private bool? arj;

        private bool? ark;

        private bool? arl;

        private string arm;

        private int? arn;

        private double? aro;

        private int arp;

        private bool? arq;

        private int? arr;

        private double? ars;

        private bool? art;

        private bool? aru;

        private bool? arv;

        private bool? arw;

        private bool? arx;

        private bool? ary;

        private bool? arz;

        private bool? asa;

        private bool? asb;

        private bool? asc;

        private bool? asd;

        private bool? ase;

        private bool? asf;

        private bool? asg;

        private bool? ash;

        private bool? asi;

        private bool? asj;

        private string ask;

        private string asl;

        private bool? asm;

        private bool? asn;

        private int aso;

        private bool? asp;

        private bool? asq;

        private bool? asr;

        private bool? ass;

        private bool? ast;

        private bool? asu;

        private int? asv;

        private int? asw;

        private bool? asx;

        private Guid asy;

        private bool? asz;

        private string ata;

        private string atb;

        private string atc;

        private string atd;

        private string ate;

        private string atf;

        private string atg;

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
                return ard;
            }
            set
            {
                if (string.Equals(ard, value, StringComparison.Ordinal))
                {
                    return;
                }
                ard = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(OrderType1)));
            }
        }

        [Category("General Settings")]
        [Display(Name = "Hide Button At All Stations", Description = "The order type will not appear on the main screen and will not be available on the order entry screen")]
        public bool? Disable
        {
            get
            {
                return are;
            }
            set
            {
                if (are == value)
                {
                    return;
                }
                are = value;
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
                return arf;
            }
            set
            {
                if (arf == value)
                {
                    return;
                }
                arf = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(DisableLocal)));
            }
        }

        [Category("General Settings")]
        [Display(Name = "Button Position", Description = "Ddetermines the sort order of the button on the main screen")]
        public int? ButtonPosition
        {
            get
            {
                return arg;
            }
            set
            {
                if (arg == value)
                {
                    return;
                }
                arg = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ButtonPosition)));
            }
        }

        [Category("General Settings")]
        [Display(Name = "Charge Takeout Containers", Description = "Charge for takeout containers. The container charge is set for each menu item in the Container Charge field.")]
        public bool? ChargeTakeoutContainers
        {
            get
            {
                return arh;
            }
            set
            {
                if (arh == value)
                {
                    return;
                }
                arh = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ChargeTakeoutContainers)));
            }
        }

        [Category("General Settings")]
        [Display(Name = "Default Menu Category", Description = "Select the menu category that appears on the order entry screen immediately after an order with this order type is started or recalled")]
        public int? DefaultMenuCategoryId
        {
            get
            {
                return ari;
            }
            set
            {
                if (ari == value)
                {
                    return;
                }
                ari = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(DefaultMenuCategoryId)));
            }
        }

        [Category("General Settings")]
        [Display(Name = "Print Recommended Gratuities", Description = "Print recommended gratuities on the customer receipt")]
        public bool? PrintSuggestedGratuities
        {
            get
            {
                return arj;
            }
            set
            {
                if (arj == value)
                {
                    return;
                }
                arj = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintSuggestedGratuities)));
            }
        }

        [Category("General Settings")]
        [Display(Name = "Rewards Prompt", Description = "Display the rewards qr code prompt immediately after the order type is selected")]
        public bool? RewardsPrompt
        {
            get
            {
                return ark;
            }
            set
            {
                if (ark == value)
                {
                    return;
                }
                ark = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(RewardsPrompt)));
            }
        }

        [Category("General Settings")]
        [Display(Name = "Loyalty Card Prompt", Description = "Display the loyalty card prompt immediately after the order type is selected")]
        public bool? LoyaltyCardPrompt
        {
            get
            {
                return arl;
            }
            set
            {
                if (arl == value)
                {
                    return;
                }
                arl = value;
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
                return arm;
            }
            set
            {
                if (string.Equals(arm, value, StringComparison.Ordinal))
                {
                    return;
                }
                arm = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(SurchargeText)));
            }
        }

        [Category("Surcharges")]
        [Display(Name = "Surcharge Type", Description = "Select either Percentage Or Fixed to determine the surcharge method")]
        public int? SurchargeType
        {
            get
            {
                return arn;
            }
            set
            {
                if (arn == value)
                {
                    return;
                }
                arn = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(SurchargeType)));
            }
        }

        [Category("Surcharges")]
        [Display(Name = "Surcharge Amount", Description = "When using the Percentage surcharge type, enter a decimal value; when using Fixed surcharges enter a dollar amount.")]
        public double? SurchargeAmount
        {
            get
            {
                return aro;
            }
            set
            {
                if (Nullable.Equals(aro, value))
                {
                    return;
                }
                aro = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(SurchargeAmount)));
            }
        }

        [Category("Surcharges")]
        [Display(Name = "Surcharge Tax Rate", Description = "Select the tax rate To apply To the surcharge")]
        public int SurchargeTaxRateId
        {
            get
            {
                return arp;
            }
            set
            {
                if (arp == value)
                {
                    return;
                }
                arp = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(SurchargeTaxRateId)));
            }
        }

        [Category("Mandatory Gratuity")]
        [Display(Name = "Enable Mandatory Gratuity", Description = "Check box to automatically apply a mandatory gratuity to the order")]
        public bool? MandatoryGratuity
        {
            get
            {
                return arq;
            }
            set
            {
                if (arq == value)
                {
                    return;
                }
                arq = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(MandatoryGratuity)));
            }
        }

        [Category("Mandatory Gratuity")]
        [Display(Name = "Minimum Guests For Gratuity", Description = "Select the minimum number of guests before the mandatory gratuity is applied")]
        public int? MinimumGuestsForGratuity
        {
            get
            {
                return arr;
            }
            set
            {
                if (arr == value)
                {
                    return;
                }
                arr = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(MinimumGuestsForGratuity)));
            }
        }

        [Category("Mandatory Gratuity")]
        [Display(Name = "Gratuity Amount", Description = "Enter the mandatory gratuity amount as a percentage")]
        public double? GratuityAmount
        {
            get
            {
                return ars;
            }
            set
            {
                if (Nullable.Equals(ars, value))
                {
                    return;
                }
                ars = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(GratuityAmount)));
            }
        }

        [Category("Mandatory Gratuity")]
        [Display(Name = "Include Tax In Gratuity Calculation", Description = "Check the box if the mandatory gratuity is calculated on the order total including tax. This setting has no effect when VAT tax is in use.")]
        public bool? IncludeTaxInGratuityCalculation
        {
            get
            {
                return art;
            }
            set
            {
                if (art == value)
                {
                    return;
                }
                art = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IncludeTaxInGratuityCalculation)));
            }
        }

        [Category("Mandatory Gratuity")]
        [Display(Name = "Exclude Discount From Mandatory Gratuity", Description = "Check the box to apply the mandatory gratuity to the subtotal before discounts are applied")]
        public bool? ExcludeDiscountFromMandatoryGratuity
        {
            get
            {
                return aru;
            }
            set
            {
                if (aru == value)
                {
                    return;
                }
                aru = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ExcludeDiscountFromMandatoryGratuity)));
            }
        }

        [Category("Customer Receipt")]
        [Display(Name = "Auto Print Receipt", Description = "Check the box to automatically print receipt each time an order is submitted")]
        public bool? AutoPrintReceipt
        {
            get
            {
                return arv;
            }
            set
            {
                if (arv == value)
                {
                    return;
                }
                arv = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(AutoPrintReceipt)));
            }
        }

        [Category("Prep Tickets")]
        [Display(Name = "Print 3-Digit Order Number At Bottom", Description = "Check the box to print a large 3-digit order number at the bottom of the prep ticket For example, order number 12345 will appear as ORDER 345.")]
        public bool? PrintLargeTicketIdAtBottom
        {
            get
            {
                return arw;
            }
            set
            {
                if (arw == value)
                {
                    return;
                }
                arw = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintLargeTicketIdAtBottom)));
            }
        }

        [Category("Label Printers")]
        [Display(Name = "Print Labels", Description = "Order items with one or more label printer enabled will be sent to label printers when the order is submitted.")]
        public bool? PrintLabels
        {
            get
            {
                return arx;
            }
            set
            {
                if (arx == value)
                {
                    return;
                }
                arx = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintLabels)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Enforce Beverage Selection", Description = "Check the box to force the user to enter a drink order for each guest before the order can be submitted. Select the mandatory beverage category in Main Settings | Order Entry Screen.")]
        public bool? ForceBeverageSelection
        {
            get
            {
                return ary;
            }
            set
            {
                if (ary == value)
                {
                    return;
                }
                ary = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ForceBeverageSelection)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Use Exact Change For Cash", Description = "The order will be settled automatically using the cash payment method and the user will remain on the order entry screen (after the order is submitted). This feature is useful for pos stations located at the bar.")]
        public bool? UseExactChangeForCash
        {
            get
            {
                return arz;
            }
            set
            {
                if (arz == value)
                {
                    return;
                }
                arz = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(UseExactChangeForCash)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Stay On Order Entry Screen", Description = "If the box is checked, the user will remain on the order entry screen after the order is submitted, or return to the order entry screen after the order is settled using the Cash, Credit or Settle buttons. This feature is useful for retail establishments, fast food restaurants or other businesses where the customer orders at the counter.")]
        public bool? StayOnOrderEntryScreen
        {
            get
            {
                return asa;
            }
            set
            {
                if (asa == value)
                {
                    return;
                }
                asa = value;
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
                return asb;
            }
            set
            {
                if (asb == value)
                {
                    return;
                }
                asb = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ShowRooms)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Guest Assignment Enabled", Description = "If the box is checked, each order item is assigned to the selected guest. This feature is useful for fine dining restaurants where multiple servers may delivery items to a single table. Both the customer receipt and prep ticket group items by guest. This feature must be enabled to allow the user to create separate orders for each guest. See the Split order topic for addition details.")]
        public bool? GuestAssignmentEnabled
        {
            get
            {
                return asc;
            }
            set
            {
                if (asc == value)
                {
                    return;
                }
                asc = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(GuestAssignmentEnabled)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Enter Number Of Guests", Description = "The server is prompted to enter the number of guests after the table is selected on the seating chart")]
        public bool? ShowGuestSelect
        {
            get
            {
                return asd;
            }
            set
            {
                if (asd == value)
                {
                    return;
                }
                asd = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ShowGuestSelect)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Show Customer Info", Description = "The user will be prompted to enter the customer address immediately after the order type is selected.")]
        public bool? ShowCustomerInfo
        {
            get
            {
                return ase;
            }
            set
            {
                if (ase == value)
                {
                    return;
                }
                ase = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ShowCustomerInfo)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Show Delivery Zones", Description = "The user will be prompted to enter the customer phone number immediately after the order type is selected.")]
        public bool? ShowDeliveryZones
        {
            get
            {
                return asf;
            }
            set
            {
                if (asf == value)
                {
                    return;
                }
                asf = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ShowDeliveryZones)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Show Phone Number", Description = "The user will be prompted to enter the customer phone number using the on-screen number pad after the order type is selected. This feature can be disabled if using a keyboard. Note that all transactions that require saving customer details must have a phone number assigned.")]
        public bool? ShowPhoneNumber
        {
            get
            {
                return asg;
            }
            set
            {
                if (asg == value)
                {
                    return;
                }
                asg = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ShowPhoneNumber)));
            }
        }

        [Category("Order Entry")]
        [Display(Name = "Show Customer Name Prompt", Description = "Show the customer name prompt after the order is submitted. The customer name prints at the top of the order (useful for counter/fast food/quick serve)")]
        public bool? QSCustomerNamePrompt
        {
            get
            {
                return ash;
            }
            set
            {
                if (ash == value)
                {
                    return;
                }
                ash = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(QSCustomerNamePrompt)));
            }
        }

        [Category("Sales Tax")]
        [Display(Name = "Bar Menu Tax Included", Description = "Bar menu items have tax included (for restaurants that collect sales tax on bar menu items ordered in the dining area but do not charge sales tax on items ordered at the bar)")]
        public bool? BarMenuTaxIncluded
        {
            get
            {
                return asi;
            }
            set
            {
                if (asi == value)
                {
                    return;
                }
                asi = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(BarMenuTaxIncluded)));
            }
        }

        [Category("Sales Tax")]
        [Display(Name = "Non Taxable", Description = "Set the entire order to be tax-exempt")]
        public bool? NonTaxable
        {
            get
            {
                return asj;
            }
            set
            {
                if (asj == value)
                {
                    return;
                }
                asj = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(NonTaxable)));
            }
        }

        [Category("Remote Display")]
        [Display(Name = "Remote Display Background Color", Description = "Background color to use in the order info header on the remote display monitors and the order information window on the order entry screen")]
        public string RemoteDisplayColor
        {
            get
            {
                return ask;
            }
            set
            {
                if (string.Equals(ask, value, StringComparison.Ordinal))
                {
                    return;
                }
                ask = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(RemoteDisplayColor)));
            }
        }

        [Category("Remote Display")]
        [Display(Name = "Remote Display Text Color", Description = "Text color to use in the order info header on the remote display monitors and the order information window on the order entry screen")]
        public string RemoteDisplayTextColor
        {
            get
            {
                return asl;
            }
            set
            {
                if (string.Equals(asl, value, StringComparison.Ordinal))
                {
                    return;
                }
                asl = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(RemoteDisplayTextColor)));
            }
        }

        [Category("Time Clock")]
        [Display(Name = "Include In Minimum Tip Declaration", Description = "Uncheck the box to exclude orders of this type when calculating the minimum gratuity declaration on the time clock screen.")]
        public bool? IncludeInMinimumTipDeclaration
        {
            get
            {
                return asm;
            }
            set
            {
                if (asm == value)
                {
                    return;
                }
                asm = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IncludeInMinimumTipDeclaration)));
            }
        }

        [Category("Call Center")]
        [Display(Name = "Display at Call Center", Description = "")]
        public bool? CallCenterEnabled
        {
            get
            {
                return asn;
            }
            set
            {
                if (asn == value)
                {
                    return;
                }
                asn = value;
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
                return aso;
            }
            set
            {
                if (aso == value)
                {
                    return;
                }
                aso = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(OrderTypeId)));
            }
        }

        public bool? PrintBlockLettersTop
        {
            get
            {
                return asp;
            }
            set
            {
                if (asp == value)
                {
                    return;
                }
                asp = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintBlockLettersTop)));
            }
        }

        public bool? PrintBlockLettersBottom
        {
            get
            {
                return asq;
            }
            set
            {
                if (asq == value)
                {
                    return;
                }
                asq = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintBlockLettersBottom)));
            }
        }

        public bool? PrintBlockLettersRemoteTop
        {
            get
            {
                return asr;
            }
            set
            {
                if (asr == value)
                {
                    return;
                }
                asr = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintBlockLettersRemoteTop)));
            }
        }

        public bool? PrintBlockLettersRemoteBottom
        {
            get
            {
                return ass;
            }
            set
            {
                if (ass == value)
                {
                    return;
                }
                ass = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintBlockLettersRemoteBottom)));
            }
        }

        public bool? PrintTicketItemCount
        {
            get
            {
                return ast;
            }
            set
            {
                if (ast == value)
                {
                    return;
                }
                ast = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintTicketItemCount)));
            }
        }

        public bool? SRMCounterMode
        {
            get
            {
                return asu;
            }
            set
            {
                if (asu == value)
                {
                    return;
                }
                asu = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(SRMCounterMode)));
            }
        }

        public int? ButtonImageId
        {
            get
            {
                return asv;
            }
            set
            {
                if (asv == value)
                {
                    return;
                }
                asv = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ButtonImageId)));
            }
        }

        public int? StartupCategories
        {
            get
            {
                return asw;
            }
            set
            {
                if (asw == value)
                {
                    return;
                }
                asw = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(StartupCategories)));
            }
        }

        public bool? TaxInclusive
        {
            get
            {
                return asx;
            }
            set
            {
                if (asx == value)
                {
                    return;
                }
                asx = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(TaxInclusive)));
            }
        }

        public Guid RowGuid
        {
            get
            {
                return asy;
            }
            set
            {
                if (asy == value)
                {
                    return;
                }
                asy = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(RowGuid)));
            }
        }

        public bool? IsSynced
        {
            get
            {
                return asz;
            }
            set
            {
                if (asz == value)
                {
                    return;
                }
                asz = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IsSynced)));
            }
        }

        [NotMapped]
        public string StoreId
        {
            get
            {
                return ata;
            }
            set
            {
                if (string.Equals(ata, value, StringComparison.Ordinal))
                {
                    return;
                }
                ata = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(StoreId)));
            }
        }

        [NotMapped]
        public string MerchantId
        {
            get
            {
                return atb;
            }
            set
            {
                if (string.Equals(atb, value, StringComparison.Ordinal))
                {
                    return;
                }
                atb = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(MerchantId)));
            }
        }

        [NotMapped]
        public string OrderTypeIconData
        {
            get
            {
                return atc;
            }
            set
            {
                if (string.Equals(atc, value, StringComparison.Ordinal))
                {
                    return;
                }
                atc = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(OrderTypeIconData)));
            }
        }

        [NotMapped]
        public string GratuityAmountPercentText
        {
            get
            {
                return atd;
            }
            set
            {
                if (string.Equals(atd, value, StringComparison.Ordinal))
                {
                    return;
                }
                atd = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(GratuityAmountPercentText)));
            }
        }

        [NotMapped]
        public string GratuityMinimumGuestText
        {
            get
            {
                return ate;
            }
            set
            {
                if (string.Equals(ate, value, StringComparison.Ordinal))
                {
                    return;
                }
                ate = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(GratuityMinimumGuestText)));
            }
        }

        [NotMapped]
        public string IncludeTaxInGratuityCalculationText
        {
            get
            {
                return atf;
            }
            set
            {
                if (string.Equals(atf, value, StringComparison.Ordinal))
                {
                    return;
                }
                atf = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IncludeTaxInGratuityCalculationText)));
            }
        }

        [NotMapped]
        public string ExcludeDiscountFromMandatoryGratuityText
        {
            get
            {
                return atg;
            }
            set
            {
                if (string.Equals(atg, value, StringComparison.Ordinal))
                {
                    return;
                }
                atg = value;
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
