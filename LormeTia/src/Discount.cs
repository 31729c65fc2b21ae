/*
 * Holds one discount's settings and its state while an order is being worked, as an entity that
 * reports its own changes. Each property setter follows the same path: it compares the incoming
 * value with the stored field, returns at once when they are equal, and otherwise stores the value
 * and raises PropertyChanged with the property's name. The attributes drive other layers. Key,
 * StringLength and Column shape the database mapping, NotMapped keeps a property out of it, and
 * Category and Display group and label properties for an editor. The constructor gives a new
 * discount its starting values.
 */
namespace LormeTia
{
    using System;
    using System.Runtime.Serialization;
    using System.Linq;
    using System.ComponentModel;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using Xamarin.Forms;
    using System.Data.Entity;
    using CommunityToolkit.Mvvm.Input;
    using CommunityToolkit.Mvvm.ComponentModel;

    /// <summary>
    /// Raises INotifyPropertyChanged itself through OnPropertyChanged, so a binding sees a property
    /// change only after its setter has stored a different value.
    /// </summary>
    public class Discount : INotifyPropertyChanged
    {
        /// <summary>
        /// Assigns through the properties rather than the fields, so every default passes the same
        /// equality check. Nothing can subscribe to PropertyChanged before the constructor returns,
        /// so these assignments notify no one. Properties not named here keep the language
        /// defaults: MerchantId, SKU, CurrentDiscountGuid and the description strings stay null,
        /// OneTime stays false, and TimeSpanOn and TimeSpanOff stay zero.
        /// </summary>
        public Discount()
        {
            // 0 equals the field's default, so the setter's equality check returns early and
            // nothing changes. The line only states the starting key explicitly.
            this.DiscountId = 0;
            // ButtonPosition is nullable, so 0 differs from the initial null and is stored. The
            // same holds for the other nullable properties given 0, 0.0 or false below.
            this.ButtonPosition = 0;
            this.DiscountName = string.Empty;
            this.PrintText = string.Empty;
            this.Method = 0;
            this.Amount = 0.0;
            // New discounts start as before-tax. Because the property is bool?, it can also later
            // hold null, which differs from both true and false.
            this.PreTax = true;
            this.Disable = false;
            this.CurrentDiscountAmount = 0.0;
            // ItemsPerTicket and IdenticalDiscountsPerTicket start at 1 rather than 0 or null.
            this.ItemsPerTicket = 1;
            this.IdenticalDiscountsPerTicket = 1;
            this.PizzaSizeStyle = false;
            this.RequiredChoices = 0;
            // Each new instance draws its own Guid, so two discounts created in the same moment
            // still get different RowGuid values, unlike DiscountId, which starts at 0 for all of
            // them.
            this.RowGuid = System.Guid.NewGuid();
            this.AllowOtherDiscounts = true;
            this.MenuItemAssignment = false;
            this.Automatic = false;
            this.Calculation = 0;
            // All seven day flags start true, so a new discount is enabled for every day until one
            // is cleared.
            this.Day1 = true;
            this.Day2 = true;
            this.Day3 = true;
            this.Day4 = true;
            this.Day5 = true;
            this.Day6 = true;
            this.Day7 = true;
            // StartDate keeps the current time of day, not midnight. A discount created at 14:30
            // starts at 14:30 today, and the next line puts EndDate at 14:30 five days later. The
            // two calls read the clock separately, so the span can exceed five days by the tiny
            // gap between them.
            this.StartDate = DateTime.Now;
            this.EndDate = DateTime.Now.AddDays(5);
            this.ExcludeBarItems = false;
            // A new instance counts as not synced until something sets IsSynced to true.
            this.IsSynced = false;
            // Year, month and day come from today's local Gregorian date, and the time is
            // 00:00:00. With the line below, StartTime and EndTime both start at the same
            // midnight, so a new discount has a zero-length time window until someone edits it.
            this.StartTime = new DateTime(DateTime.Today.Ticks);
            this.EndTime = new DateTime(DateTime.Today.Ticks);
            this.RestrictTime = false;
            this.OrderTypeId = 0;
            // The integer literal 0 converts to the double 0.0 held by OrderMinimum.
            this.OrderMinimum = 0;
            // StoreId starts as an empty string while MerchantId stays null. Code that tests these
            // two for "no value" has to treat them differently.
            this.StoreId = string.Empty;
        }

        #region Properties
        private string _DiscountName;
        /// <summary>
        /// StringLength(50) is a validation rule, and Entity Framework also uses it as the column's
        /// maximum length. The setter itself does not check it, so a 60-character name is stored
        /// and announced here, and it fails only when validation or a save runs.
        /// </summary>
        [StringLength(50)]
        [Category("General Settings")]
        [Display(Name = "Discount Name", Description = "Enter the name of the discount with a maximum length of 50 characters.")]
        public string DiscountName
        {
            get => _DiscountName;
            set
            {
                // The static string.Equals is ordinal and case-sensitive, and it treats two nulls
                // as equal. So "Pizza" replaced by "pizza" raises the event, while null replaced
                // by null does not. null and "" count as different.
                if (string.Equals(_DiscountName, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _DiscountName = value;
                // The event is raised after the field is stored, so a handler that reads
                // DiscountName sees the new value. nameof keeps the reported name in step with the
                // property if the property is renamed.
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(DiscountName)));
            }
        }

        private string _PrintText;
        [StringLength(50)]
        [Category("General Settings")]
        [Display(Name = "Print Text", Description = "Enter the text to print on the customer receipt with a maximum length of 50 characters.")]
        public string PrintText
        {
            get => _PrintText;
            set
            {
                if (string.Equals(_PrintText, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _PrintText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PrintText)));
            }
        }

        private int? _ButtonPosition;
        [Category("General Settings")]
        [Display(Name = "Button Position", Description = "Select the position of the discount on the order entry screen discounts list")]
        public int? ButtonPosition
        {
            get => _ButtonPosition;
            set
            {
                // Nullable.Equals treats null and null as equal, but null and 0 as different.
                // Setting ButtonPosition to 0 on an instance whose value is null therefore stores
                // 0 and raises the event.
                if (Nullable.Equals(_ButtonPosition, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _ButtonPosition = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ButtonPosition)));
            }
        }

        private bool? _Automatic;
        [Category("General Settings")]
        [Display(Name = "Automatic", Description = "Load the discount whenever an order is started or recalled")]
        public bool? Automatic
        {
            get => _Automatic;
            set
            {
                if (Nullable.Equals(_Automatic, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _Automatic = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Automatic)));
            }
        }

        private string _SKU;
        [StringLength(50)]
        [Category("General Settings")]
        [Display(Name = "SKU (Barcode)", Description = "Enter the unique barcode that is used to identify a paper coupon")]
        public string SKU
        {
            get => _SKU;
            set
            {
                if (string.Equals(_SKU, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _SKU = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(SKU)));
            }
        }

        private bool? _Disable;
        [Category("General Settings")]
        [Display(Name = "Hide", Description = "Check the box to prevent the discount from appearing on the order entry screen.")]
        public bool? Disable
        {
            get => _Disable;
            set
            {
                if (Nullable.Equals(_Disable, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _Disable = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Disable)));
            }
        }

        /// <summary>
        /// Calculation and Method are separate nullable integers, and the constructor sets both to
        /// 0. The setters accept any value, including negatives and null.
        /// </summary>
        private int? _Calculation;
        [Category("Calculation")]
        [Display(Name = "Type", Description = "Select the discount method.")]
        public int? Calculation
        {
            get => _Calculation;
            set
            {
                if (Nullable.Equals(_Calculation, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _Calculation = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Calculation)));
            }
        }

        private double? _Amount;
        [Category("Calculation")]
        [Display(Name = "Amount", Description = "Enter the amount or percentage to deduct.")]
        public double? Amount
        {
            get => _Amount;
            set
            {
                // Nullable.Equals on double? uses double.Equals, which counts NaN as equal to NaN.
                // Assigning NaN twice raises only one event. Values that differ only by rounding
                // still count as different: 0.1 + 0.2 is not 0.3.
                if (Nullable.Equals(_Amount, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _Amount = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Amount)));
            }
        }

        private bool? _PreTax;
        [Category("Calculation")]
        [Display(Name = "Before tax", Description = "When menu item assignment is enabled, check the box to apply the discount as a line item so that the order item price is discounted before the tax is calculated")]
        public bool? PreTax
        {
            get => _PreTax;
            set
            {
                if (Nullable.Equals(_PreTax, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _PreTax = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PreTax)));
            }
        }

        private bool? _ExcludeBarItems;
        [Category("Calculation")]
        [Display(Name = "Exclude Bar Menu Items", Description = "Check the box to exclude bar menu items when calculating the percentage discount amount")]
        public bool? ExcludeBarItems
        {
            get => _ExcludeBarItems;
            set
            {
                if (Nullable.Equals(_ExcludeBarItems, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _ExcludeBarItems = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ExcludeBarItems)));
            }
        }

        /// <summary>
        /// OrderMinimum accepts any double, including negative values and null. The setter checks
        /// only for equality.
        /// </summary>
        private double? _OrderMinimum;
        [Category("Restrictions")]
        [Display(Name = "Order Minimum", Description = "Enter the minimum total order amount required before this discount will be applied")]
        public double? OrderMinimum
        {
            get => _OrderMinimum;
            set
            {
                if (Nullable.Equals(_OrderMinimum, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _OrderMinimum = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(OrderMinimum)));
            }
        }

        private int? _OrderTypeId;
        [Category("Restrictions")]
        [Display(Name = "OrderType", Description = "Specify whether this discount can be used with all order types or a single order type")]
        public int? OrderTypeId
        {
            get => _OrderTypeId;
            set
            {
                if (Nullable.Equals(_OrderTypeId, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _OrderTypeId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(OrderTypeId)));
            }
        }

        private int? _IdenticalDiscountsPerTicket;
        [Category("Restrictions")]
        [Display(Name = "Identical Discounts Per Order", Description = "The number of times this discount can be used on the same order")]
        public int? IdenticalDiscountsPerTicket
        {
            get => _IdenticalDiscountsPerTicket;
            set
            {
                if (Nullable.Equals(_IdenticalDiscountsPerTicket, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _IdenticalDiscountsPerTicket = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IdenticalDiscountsPerTicket)));
            }
        }

        private int? _ItemsPerTicket;
        [Category("Restrictions")]
        [Display(Name = "Items Per Order", Description = "Enter the maximum number of items that this discount can be applied to a single order. For example, BUY 1 GET 1 FREE will be applied twice if this value is set to 4 and the order contains 4.")]
        public int? ItemsPerTicket
        {
            get => _ItemsPerTicket;
            set
            {
                if (Nullable.Equals(_ItemsPerTicket, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _ItemsPerTicket = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ItemsPerTicket)));
            }
        }

        private bool? _AllowOtherDiscounts;
        [Category("Restrictions")]
        [Display(Name = "Allow Other Discounts", Description = "Check the box if this discount can be applied to an order that already has other discounts applied")]
        public bool? AllowOtherDiscounts
        {
            get => _AllowOtherDiscounts;
            set
            {
                if (Nullable.Equals(_AllowOtherDiscounts, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _AllowOtherDiscounts = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(AllowOtherDiscounts)));
            }
        }

        private bool? _MenuItemAssignment;
        [Category("Restrictions")]
        [Display(Name = "Menu Item Assignment", Description = "Check the box if this discount is applied only to specific menu items or categories")]
        public bool? MenuItemAssignment
        {
            get => _MenuItemAssignment;
            set
            {
                if (Nullable.Equals(_MenuItemAssignment, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _MenuItemAssignment = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(MenuItemAssignment)));
            }
        }

        private bool? _PizzaSizeStyle;
        [Category("Restrictions")]
        [Display(Name = "", Description = "")]
        public bool? PizzaSizeStyle
        {
            get => _PizzaSizeStyle;
            set
            {
                if (Nullable.Equals(_PizzaSizeStyle, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _PizzaSizeStyle = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PizzaSizeStyle)));
            }
        }

        private int? _RequiredChoices;
        [Category("Restrictions")]
        [Display(Name = "", Description = "")]
        public int? RequiredChoices
        {
            get => _RequiredChoices;
            set
            {
                if (Nullable.Equals(_RequiredChoices, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _RequiredChoices = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(RequiredChoices)));
            }
        }

        private DateTime? _StartDate;
        /// <summary>
        /// Column(TypeName = "datetime2") maps the value to SQL Server's datetime2 type rather than
        /// datetime. datetime2 covers DateTime's full range, so a value such as DateTime.MinValue
        /// can be stored without a range error.
        /// </summary>
        [Column(TypeName = "datetime2")]
        [Category("Date Availability")]
        [Display(Name = "Start Date", Description = "Enter the date that the discount becomes active.")]
        public DateTime? StartDate
        {
            get => _StartDate;
            set
            {
                if (Nullable.Equals(_StartDate, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _StartDate = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(StartDate)));
            }
        }

        private DateTime? _EndDate;
        [Column(TypeName = "datetime2")]
        [Category("Date Availability")]
        [Display(Name = "End Date", Description = "Enter the date that the discount expires")]
        public DateTime? EndDate
        {
            get => _EndDate;
            set
            {
                if (Nullable.Equals(_EndDate, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _EndDate = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(EndDate)));
            }
        }

        /// <summary>
        /// RestrictTime is a plain bool, unlike most flags here, so it has no null state. The
        /// setter compares with ==.
        /// </summary>
        private bool _RestrictTime;
        [Category("Time of Day Availability")]
        [Display(Name = "Restrict Time", Description = "Check the box to set a time range when the discount is valid")]
        public bool RestrictTime
        {
            get => _RestrictTime;
            set
            {
                if (_RestrictTime == value)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _RestrictTime = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(RestrictTime)));
            }
        }

        private DateTime? _StartTime;
        [Column(TypeName = "datetime2")]
        [Category("Time of Day Availability")]
        [Display(Name = "Start Time", Description = "Enter the time that the discount begins")]
        public DateTime? StartTime
        {
            get => _StartTime;
            set
            {
                // DateTime equality compares ticks only and ignores Kind. The same instant
                // labelled Local and then Unspecified counts as unchanged and raises no event.
                if (Nullable.Equals(_StartTime, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _StartTime = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(StartTime)));
            }
        }

        private DateTime? _EndTime;
        [Column(TypeName = "datetime2")]
        [Category("Time of Day Availability")]
        [Display(Name = "End Time", Description = "Enter the time that the discount ends")]
        public DateTime? EndTime
        {
            get => _EndTime;
            set
            {
                if (Nullable.Equals(_EndTime, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _EndTime = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(EndTime)));
            }
        }

        /// <summary>
        /// The seven day flags are bool?, so each has three states. Null differs from false in the
        /// equality check, so changing null to false raises the event.
        /// </summary>
        private bool? _Day1;
        [Category("Day of Week Availability")]
        [Display(Name = "", Description = "Check the box if the discount is available on the selected day")]
        public bool? Day1
        {
            get => _Day1;
            set
            {
                if (Nullable.Equals(_Day1, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _Day1 = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Day1)));
            }
        }

        private bool? _Day2;
        [Category("Day of Week Availability")]
        [Display(Name = "", Description = "Check the box if the discount is available on the selected day")]
        public bool? Day2
        {
            get => _Day2;
            set
            {
                if (Nullable.Equals(_Day2, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _Day2 = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Day2)));
            }
        }

        private bool? _Day3;
        [Category("Day of Week Availability")]
        [Display(Name = "", Description = "Check the box if the discount is available on the selected day")]
        public bool? Day3
        {
            get => _Day3;
            set
            {
                if (Nullable.Equals(_Day3, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _Day3 = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Day3)));
            }
        }

        private bool? _Day4;
        [Category("Day of Week Availability")]
        [Display(Name = "", Description = "Check the box if the discount is available on the selected day")]
        public bool? Day4
        {
            get => _Day4;
            set
            {
                if (Nullable.Equals(_Day4, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _Day4 = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Day4)));
            }
        }

        private bool? _Day5;
        [Category("Day of Week Availability")]
        [Display(Name = "", Description = "Check the box if the discount is available on the selected day")]
        public bool? Day5
        {
            get => _Day5;
            set
            {
                if (Nullable.Equals(_Day5, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _Day5 = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Day5)));
            }
        }

        private bool? _Day6;
        [Category("Day of Week Availability")]
        [Display(Name = "", Description = "Check the box if the discount is available on the selected day")]
        public bool? Day6
        {
            get => _Day6;
            set
            {
                if (Nullable.Equals(_Day6, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _Day6 = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Day6)));
            }
        }

        private bool? _Day7;
        [Category("Day of Week Availability")]
        [Display(Name = "", Description = "Check the box if the discount is available on the selected day")]
        public bool? Day7
        {
            get => _Day7;
            set
            {
                if (Nullable.Equals(_Day7, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _Day7 = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Day7)));
            }
        }

        private int _DiscountId;
        /// <summary>
        /// Key makes DiscountId the entity's primary key. ReadOnly(true) only tells property
        /// editors not to offer the field for editing. The setter stays public, so code can still
        /// assign the key.
        /// </summary>
        [Key, ReadOnly(true)]
        [Category("Reporting")]
        [Display(Name = "Id", Description = "The discount Id used for custom reports. This value is read-only and cannot be modified.")]
        public int DiscountId
        {
            get => _DiscountId;
            set
            {
                if (_DiscountId == value)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _DiscountId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(DiscountId)));
            }
        }

        private Guid _RowGuid;
        /// <summary>
        /// RowGuid carries no NotMapped, so it is stored along with the mapped columns. The
        /// constructor gives each instance a fresh value, and Guid's == compares the full 128-bit
        /// value.
        /// </summary>
        public Guid RowGuid
        {
            get => _RowGuid;
            set
            {
                if (_RowGuid == value)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _RowGuid = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(RowGuid)));
            }
        }

        private bool? _IsSynced;
        /// <summary>
        /// IsSynced is persisted like the other mapped fields. The constructor sets it to false
        /// rather than leaving it null.
        /// </summary>
        public bool? IsSynced
        {
            get => _IsSynced;
            set
            {
                if (Nullable.Equals(_IsSynced, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _IsSynced = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IsSynced)));
            }
        }

        private int? _Method;
        public int? Method
        {
            get => _Method;
            set
            {
                if (Nullable.Equals(_Method, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _Method = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Method)));
            }
        }

        private bool _OneTime;
        /// <summary>
        /// OneTime is a non-nullable bool that the constructor never sets, so every new instance
        /// starts at false.
        /// </summary>
        public bool OneTime
        {
            get => _OneTime;
            set
            {
                if (_OneTime == value)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _OneTime = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(OneTime)));
            }
        }

        private string _StoreId;
        /// <summary>
        /// NotMapped leaves StoreId out of the Entity Framework model, so its value lives only on
        /// this object and is lost when the entity is reloaded from the database.
        /// </summary>
        [NotMapped]
        public string StoreId
        {
            get => _StoreId;
            set
            {
                if (string.Equals(_StoreId, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _StoreId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(StoreId)));
            }
        }

        private string _MerchantId;
        /// <summary>
        /// MerchantId is also NotMapped but is never set by the constructor, so it stays null until
        /// assigned.
        /// </summary>
        [NotMapped]
        public string MerchantId
        {
            get => _MerchantId;
            set
            {
                if (string.Equals(_MerchantId, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _MerchantId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(MerchantId)));
            }
        }

        private string _DiscountCalculationAmountDescription;
        /// <summary>
        /// The three description strings are NotMapped and never set in this class. They stay null
        /// until other code fills them, and the setter announces each change so bound text updates.
        /// </summary>
        [NotMapped]
        public string DiscountCalculationAmountDescription
        {
            get => _DiscountCalculationAmountDescription;
            set
            {
                if (string.Equals(_DiscountCalculationAmountDescription, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _DiscountCalculationAmountDescription = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(DiscountCalculationAmountDescription)));
            }
        }

        private string _DiscountExpiresDescription;
        [NotMapped]
        public string DiscountExpiresDescription
        {
            get => _DiscountExpiresDescription;
            set
            {
                if (string.Equals(_DiscountExpiresDescription, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _DiscountExpiresDescription = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(DiscountExpiresDescription)));
            }
        }

        private string _DiscountItemsPerOrderDescription;
        [NotMapped]
        public string DiscountItemsPerOrderDescription
        {
            get => _DiscountItemsPerOrderDescription;
            set
            {
                if (string.Equals(_DiscountItemsPerOrderDescription, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _DiscountItemsPerOrderDescription = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(DiscountItemsPerOrderDescription)));
            }
        }

        private TimeSpan _TimeSpanOn;
        /// <summary>
        /// TimeSpanOn and TimeSpanOff are NotMapped and start at TimeSpan.Zero. Nothing here
        /// derives them from StartTime or EndTime, so the two pairs change independently.
        /// </summary>
        [NotMapped]
        public TimeSpan TimeSpanOn
        {
            get => _TimeSpanOn;
            set
            {
                // The static TimeSpan.Equals compares tick counts. Ninety minutes and 1.5 hours
                // are the same value and raise no event.
                if (TimeSpan.Equals(_TimeSpanOn, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _TimeSpanOn = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(TimeSpanOn)));
            }
        }

        private TimeSpan _TimeSpanOff;
        [NotMapped]
        public TimeSpan TimeSpanOff
        {
            get => _TimeSpanOff;
            set
            {
                if (TimeSpan.Equals(_TimeSpanOff, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _TimeSpanOff = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(TimeSpanOff)));
            }
        }

        private double _DeleteButtonColumnWidth;
        /// <summary>
        /// IgnoreDataMember also leaves this width out of serializers that honor it, while the
        /// other NotMapped properties are left out only of the database mapping.
        /// </summary>
        [NotMapped, IgnoreDataMember]
        public double DeleteButtonColumnWidth
        {
            get => _DeleteButtonColumnWidth;
            set
            {
                // The double == comparison is false for NaN against NaN, so assigning NaN
                // repeatedly raises an event each time. Amount, which uses Nullable.Equals, does
                // not.
                if (_DeleteButtonColumnWidth == value)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _DeleteButtonColumnWidth = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(DeleteButtonColumnWidth)));
            }
        }

        private string _CurrentDiscountGuid;
        /// <summary>
        /// CurrentDiscountGuid is a string, not a Guid like RowGuid, so the case-sensitive string
        /// comparison in its setter decides whether it changed.
        /// </summary>
        [NotMapped]
        public string CurrentDiscountGuid
        {
            get => _CurrentDiscountGuid;
            set
            {
                if (string.Equals(_CurrentDiscountGuid, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _CurrentDiscountGuid = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(CurrentDiscountGuid)));
            }
        }

        private double _CurrentDiscountAmount;
        /// <summary>
        /// CurrentDiscountAmount is NotMapped and starts at 0.0 in the constructor. Like
        /// DeleteButtonColumnWidth, its check uses ==, so NaN always counts as a change.
        /// </summary>
        [NotMapped]
        public double CurrentDiscountAmount
        {
            get => _CurrentDiscountAmount;
            set
            {
                if (_CurrentDiscountAmount == value)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _CurrentDiscountAmount = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(CurrentDiscountAmount)));
            }
        }

        private int _CurrentDiscountItemCount;
        /// <summary>
        /// These current-discount counters and ids are plain ints kept only in memory. They start
        /// at 0 and accept any value, including negatives.
        /// </summary>
        [NotMapped]
        public int CurrentDiscountItemCount
        {
            get => _CurrentDiscountItemCount;
            set
            {
                if (_CurrentDiscountItemCount == value)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _CurrentDiscountItemCount = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(CurrentDiscountItemCount)));
            }
        }

        private int _CurrentDiscountItemTaxRateId;
        [NotMapped]
        public int CurrentDiscountItemTaxRateId
        {
            get => _CurrentDiscountItemTaxRateId;
            set
            {
                if (_CurrentDiscountItemTaxRateId == value)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _CurrentDiscountItemTaxRateId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(CurrentDiscountItemTaxRateId)));
            }
        }

        private int _UserId;
        [NotMapped]
        public int UserId
        {
            get => _UserId;
            set
            {
                if (_UserId == value)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _UserId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(UserId)));
            }
        }

        private bool? _PercentageDiscountIncludeModifiers;
        /// <summary>
        /// PercentageDiscountIncludeModifiers and VatAmount are NotMapped and nullable. The
        /// constructor never sets them, so both start null, and Nullable.Equals makes null to
        /// false, or null to 0, count as a change.
        /// </summary>
        [NotMapped]
        public bool? PercentageDiscountIncludeModifiers
        {
            get => _PercentageDiscountIncludeModifiers;
            set
            {
                if (Nullable.Equals(_PercentageDiscountIncludeModifiers, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _PercentageDiscountIncludeModifiers = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PercentageDiscountIncludeModifiers)));
            }
        }

        private double? _VatAmount;
        [NotMapped]
        public double? VatAmount
        {
            get => _VatAmount;
            set
            {
                if (Nullable.Equals(_VatAmount, value) == true)
                {
                    // Filter out changes that don't actually change the value
                    return;
                }
                _VatAmount = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(VatAmount)));
            }
        }
        #endregion

        /// <summary>
        /// Handlers run synchronously on whichever thread calls a setter. A setter called off the
        /// UI thread therefore notifies bound UI code on that same thread.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// OnPropertyChanged is protected, so a derived class can raise the event for its own
        /// properties with the same arguments.
        /// </summary>
        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            // The null-conditional call reads the delegate once, so with no subscribers nothing is
            // invoked and no NullReferenceException occurs. The object passed as sender is always
            // this instance.
            PropertyChanged?.Invoke(this, eventArgs);
        }
    }
}
