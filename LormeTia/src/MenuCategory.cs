/*
 * Holds the editable settings of one menu category as a bindable object, with data-annotation
 * attributes for database mapping and for property-editor display. Every property keeps its own
 * private backing field, compares the incoming value with the stored one and, only on a real
 * change, stores it and calls OnPropertyChanged, which raises PropertyChanged for bindings and
 * other subscribers. The constructor fills defaults through these same setters, so some
 * assignments store values while others match field initializers and return early. The MenuTypeId
 * setter is the one setter that also writes another property, IsBarMenu. Properties marked
 * NotMapped live only on the instance and take no part in the table mapping.
 */
using System;
using System.Linq;

using LormeTia;
using Xamarin.Forms;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// Bindable record for one menu category. Every setter skips equal values and only raises
    /// PropertyChanged on a real change, so writing the same value twice sends no second notice.
    /// </summary>
    public class MenuCategory : INotifyPropertyChanged
    {

        /// <summary>
        /// The constructor runs every setter, but nothing can have subscribed yet, so no handler
        /// sees these notices. Fields that already hold the same value from their initializer
        /// return early.
        /// </summary>
        public MenuCategory() 
        {
            // The backing field starts null, so this stores the empty string. A freshly built
            // category therefore has a name that is non-null but blank.
            MenuCategoryName = string.Empty;
            // Same null-to-empty step for the second-language text, so code reading Language2 on a
            // new record gets "" rather than null.
            Language2 =  string.Empty;

            // The backing field is null here, so this stores 1 and raises a notice. A new category
            // therefore starts with a position of 1, not with no position.
            ButtonPosition = 1;
            // Equal to the field initializer of 0, so the setter returns at its equality check and
            // the field keeps its initialized value.
            MenuId = 0;
            // The backing field starts as null, so this setter runs and sets IsBarMenu to false
            // through the MenuTypeId setter.
            MenuTypeId = 0;
            // Matches the field initializer for Visibility, so this setter returns without a
            // notice.
            Visibility = 2;
            // Also matches its initializer of 0, so the setter returns early and stores nothing.
            ButtonImageId = 0;


            // Day1 to Day7 are initialized to false at their fields, so these seven assignments
            // each return at the equality check and change nothing.
            Day1 = false;
            Day2 = false;
            Day3 = false;
            Day4 = false;
            Day5 = false;
            Day6 = false;
            Day7 = false;

            // TimeOn and TimeOff each read the clock in a separate call, so the two values are not
            // guaranteed to be identical.
            TimeOn = DateTime.Now;
            // Both values carry today's date as well as the time of day. TimeSpanOn and
            // TimeSpanOff are not set here, so they stay at TimeSpan.Zero.
            TimeOff = DateTime.Now;
            // The int 0 converts to the double? value 0.0, which equals the field initializer, so
            // the setter returns without storing or notifying.
            Markup = 0;
            // Matches the 0 initializer of TaxRateId, so this returns early.
            TaxRateId = 0;
            // Each UpchargeN flag is initialized to false at its field, so the six flag
            // assignments return early. The Desc, Prefix and Suffix assignments replace null
            // backing fields with empty strings, so those do store values.
            Upcharge1 = false;
            Upcharge1Desc = string.Empty;
            Upcharge1Prefix = string.Empty;
            Upcharge1Suffix = string.Empty;
            Upcharge2 = false;
            Upcharge2Desc = string.Empty;
            Upcharge2Prefix = string.Empty;
            Upcharge2Suffix = string.Empty;
            Upcharge3 = false;
            Upcharge3Desc = string.Empty;
            Upcharge3Prefix = string.Empty;
            Upcharge3Suffix = string.Empty;
            Upcharge4 = false;
            Upcharge4Desc = string.Empty;
            Upcharge4Prefix = string.Empty;
            Upcharge4Suffix = string.Empty;
            Upcharge5 = false;
            Upcharge5Desc = string.Empty;
            Upcharge5Prefix = string.Empty;
            Upcharge5Suffix = string.Empty;
            Upcharge6 = false;
            Upcharge6Desc = string.Empty;
            Upcharge6Prefix = string.Empty;
            Upcharge6Suffix = string.Empty;

            // These two backing fields start null, so both assignments store false and turn the
            // three-state flags into a definite no.
            ExcludeFromSpecialPricing = false;
            ExcludeFromEventPricing = false;

            // The six inventory fields start null. Each assignment stores 0.0, so a new record
            // holds a multiplier of zero rather than null for every upcharge.
            Upcharge1Inventory = 0;
            Upcharge2Inventory = 0;
            Upcharge3Inventory = 0;
            Upcharge4Inventory = 0;
            Upcharge5Inventory = 0;
            Upcharge6Inventory = 0;

            // Availability goes from null to 0 here, and WebDescription on the next line goes from
            // null to empty.
            Availability = 0;
            WebDescription = string.Empty;

            // Four of these five style assignments match their field initializers and return
            // early. dnButtonForeground is the exception: its initializer differs in letter case,
            // so it stores a new value.
            dnButtonBackground = "DarkGoldenrod";
            dnButtonImagePathFill = "White";
            dnButtonForeground = "White";
            dnImageType = 0;
            dnImagePathId = 0;

            // The backing field is null, so this stores true. Of the bool? flags the constructor
            // sets, this is the only one that starts true; the others start false.
            AlwaysShowBarModifiers = true;
            // Null becomes false here, so a new record has a definite value for this flag.
            TakeoutNonTaxable = false; 


            // MinimumAgeVerification, VisibleColumns and VisibleRows all go from null to 0 in
            // these assignments. A zero in any of them is a stored value, not a missing one.
            MinimumAgeVerification = 0;

            VisibleColumns = 0;
            VisibleRows = 0;
            // IsRetail becomes false over its null field. DisableLocal, MenuCategoryId, the image
            // properties and the NotMapped text and time fields are not assigned, so they keep
            // their language defaults of false, 0, null or TimeSpan.Zero.
            IsRetail = false;

            // Each new instance gets a fresh identifier. When a record is loaded from the
            // database, the stored value is written through the setter afterwards and replaces
            // this one.
            RowGuid = Guid.NewGuid();
            // A new record starts as not synced.
            IsSynced = false;
        }


        #region General Settings


        /// <summary>
        /// The StringLength limit of 50 characters is read by validators and by the database
        /// mapping. The setter itself accepts text of any length.
        /// </summary>
        [StringLength(50)]
        [System.ComponentModel.Category("General Settings")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Category Name", Description = "The name that appears on the menu category button and reports. Each category must have a name (do not leave blank)")]
        public string MenuCategoryName
        {
            get => _menuCategoryName;
            set
            {
                // string.Equals here is an ordinal, case-sensitive comparison. Null and empty
                // count as different values, so changing from one to the other raises a notice.
                if (string.Equals(_menuCategoryName, value)) return;
                _menuCategoryName = value;
                // The notice is raised after the field is written, so a handler that reads the
                // property back sees the new value. Every setter in this class keeps the same
                // store-then-notify order.
                OnPropertyChanged("MenuCategoryName");
            }
        }
        private string _menuCategoryName;


        /// <summary>
        /// Being nullable, this can hold null as well as 0, and both make IsBarMenu false. Changing
        /// from the bar value to any other value raises MenuTypeId and then IsBarMenu. Changing
        /// between two non-bar values raises only MenuTypeId, because IsBarMenu's own check sees no
        /// change.
        /// </summary>
        [System.ComponentModel.Category("General Settings")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Menu Type", Description = "Specify whether this category is for regular or bar menu items")]
        public int? MenuTypeId
        {
            get => _menuTypeId;
            set
            {
                // Nullable.Equals treats two nulls as equal and null as unequal to any value, so
                // setting null over a value raises a notice.
                if (Nullable.Equals(_menuTypeId, value)) return;
                _menuTypeId = value;
                OnPropertyChanged("MenuTypeId");

                // IsBarMenu is derived here and nowhere else in this class. Only a MenuTypeId of 2
                // makes it true; null or any other value makes it false. It runs after the
                // MenuTypeId notice, so a handler for that notice still reads the old IsBarMenu.
                IsBarMenu = (MenuTypeId == (int)Enums.MenuTypeId.BarMenu);
            }
        }
        private int? _menuTypeId;



        /// <summary>
        /// This text field allows 255 characters, against the 50 declared on the other text fields.
        /// </summary>
        [System.ComponentModel.Category("General Settings")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Web Description", Description = "Specify the text to appear below the category name at the online ordering site")]
        [StringLength(255)]
        public string WebDescription
        {
            get => _webDescription;
            set
            {
                if (string.Equals(_webDescription, value)) return;
                _webDescription = value;
                OnPropertyChanged("WebDescription");
            }
        }
        private string _webDescription;





        /// <summary>
        /// The order value can be cleared to null. Nothing here keeps positions unique or
        /// contiguous, so two categories can both hold 3.
        /// </summary>
        [System.ComponentModel.Category("General Settings")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Button Position", Description = "This value determines the order in which the menu category will appear on the main screen.")]
        public int? ButtonPosition
        {
            get => _buttonPosition;
            set
            {
                if (Nullable.Equals(_buttonPosition, value)) return;
                _buttonPosition = value;
                OnPropertyChanged("ButtonPosition");
            }
        }
        private int? _buttonPosition;



        /// <summary>
        /// The display text describes three states, but the property holds them only as an int?
        /// with no range check. Any integer, or null, is accepted and stored.
        /// </summary>
        [System.ComponentModel.Category("General Settings")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Visibility", Description = "Select the button visibility On the order entry screen. The button can be visible, hidden, or act as a spacer to separate the surrounding buttons")]
        public int? Visibility
        {
            get => _visibility;
            set
            {
                if (Nullable.Equals(_visibility, value)) return;
                _visibility = value;
                OnPropertyChanged("Visibility");
            }
        }
        private int? _visibility = 2;



        /// <summary>
        /// Not stored in the database. The value lives only on this instance, which is how the
        /// setting stays local to one station.
        /// </summary>
        [NotMapped]
        [System.ComponentModel.Category("General Settings")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Hide Button At This Station", Description = "If this setting is enabled, the menu category will not appear on the order entry screen at this pos station. The setting applies to this pos station only.")]
        public bool DisableLocal
        {
            // This is a plain bool rather than bool?, so it defaults to false and can never be
            // null. The constructor does not touch it.
            get => _disableLocal;
            set
            {
                // The bool is compared with ==, which is the same check Nullable.Equals makes for
                // the other flags, minus the null case.
                if (_disableLocal == value) return;
                _disableLocal = value;
                OnPropertyChanged("DisableLocal");
            }
        }
        private bool _disableLocal;







        /// <summary>
        /// Unlike the properties around it, this one takes its help text from
        /// System.ComponentModel.Description instead of the Display attribute's Description.
        /// </summary>
        [System.ComponentModel.Category("General Settings")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Availability")]
        [System.ComponentModel.Description("The menu item availability can be set to in-store only, online ordering only or both")]
        public int? Availability
        {
            get => _availability;
            set
            {
                if (Nullable.Equals(_availability, value)) return;
                _availability = value;
                OnPropertyChanged("Availability");
            }
        }
        private int? _availability;



        /// <summary>
        /// This is a three-state flag that can be true, false or null, and the constructor makes it
        /// false.
        /// </summary>
        [System.ComponentModel.Category("General Settings")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Retail Category", Description = "Check box to include menu items in this menu category on the retail search results screen)")]
        public bool? IsRetail
        {
            get => _isRetail;
            set
            {
                // Changing from false to null counts as a change and notifies, even though both
                // read as not retail to code that tests == true.
                if (Nullable.Equals(_isRetail, value)) return;
                _isRetail = value;
                OnPropertyChanged("IsRetail");
            }
        }
        private bool? _isRetail;





        [System.ComponentModel.Category("General Settings")]  
        [System.ComponentModel.DataAnnotations.Display(Name = "Always Show Bar Modifiers", Description = "Check box to hide the bar modifiers row and prep item row by default so that menu item buttons are larger (the modifier screen can still be accessed by selecting the order item)")]
        public bool? AlwaysShowBarModifiers
        {
            get => _alwaysShowBarModifiers;
            set
            {
                // Nullable.Equals checks HasValue first. So null against false is unequal and
                // raises a notice, while true assigned over true returns.
                if (Nullable.Equals(_alwaysShowBarModifiers, value)) return;
                _alwaysShowBarModifiers = value;
                OnPropertyChanged("AlwaysShowBarModifiers");
            }
        }
        private bool? _alwaysShowBarModifiers;




        /// <summary>
        /// This holds a count of buttons across. The setter stores zero, negatives and null without
        /// any check.
        /// </summary>
        [System.ComponentModel.Category("General Settings")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Visible Columns", Description = "Select the number of order entry screen menu category buttons to display horizontally")]
        public int? VisibleColumns
        {
            get => _visibleColumns;
            set
            {
                if (Nullable.Equals(_visibleColumns, value)) return;
                _visibleColumns = value;
                OnPropertyChanged("VisibleColumns");
            }
        }
        private int? _visibleColumns;



        /// <summary>
        /// Same rules as VisibleColumns: any int, or null, is stored as given.
        /// </summary>
        [System.ComponentModel.Category("General Settings")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Visible Rows", Description = "Select the number of order entry screen menu category buttons to display vertically before the vertical scroll bar appears")]
        public int? VisibleRows
        {
            get => _visibleRows;
            set
            {
                if (Nullable.Equals(_visibleRows, value)) return;
                _visibleRows = value;
                OnPropertyChanged("VisibleRows");
            }
        }
        private int? _visibleRows;







        /// <summary>
        /// Stored as an int?, set to 0 by the constructor. The setter does not bound the value.
        /// </summary>
        [System.ComponentModel.Category("General Settings")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Minimum Age Verification", Description = "Specify whether items in this menu category require age verification")]
        public int? MinimumAgeVerification
        {
            get => _minimumAgeVerification;
            set
            {
                if (Nullable.Equals(_minimumAgeVerification, value)) return;
                _minimumAgeVerification = value;
                OnPropertyChanged("MinimumAgeVerification");
            }
        }
        private int? _minimumAgeVerification;




        #endregion


        #region Pricing

        /// <summary>
        /// Nullable.Equals defers to double.Equals here. So 0.0 and -0.0 count as equal, and
        /// assigning -0.0 over 0.0 keeps 0.0 and raises nothing. NaN assigned over NaN is also
        /// treated as equal, so it notifies only once.
        /// </summary>
        [System.ComponentModel.Category("Pricing")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Inventory Markup", Description = "This value is used when calculating the recommended price on the inventory recipe editor (only for menu items in this category)")]
        public double? Markup
        {
            get => _markup;
            set
            {
                if (Nullable.Equals(_markup, value)) return;
                _markup = value;
                OnPropertyChanged("Markup");
            }
        }
        private double? _markup = 0.0;




        /// <summary>
        /// This stores the id of a tax rate as an int?. Nothing in this class checks that a rate
        /// with that id exists.
        /// </summary>
        [System.ComponentModel.Category("Pricing")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Bar Menu Tax Rate", Description = "Select the sales tax rate for all items in this bar menu category.")]
        public int? TaxRateId
        {
            get => _taxRateId;
            set
            {
                if (Nullable.Equals(_taxRateId, value)) return;
                _taxRateId = value;
                OnPropertyChanged("TaxRateId");
            }
        }
        private int? _taxRateId = 0;







        [System.ComponentModel.Category("Pricing")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Exclude From Special Pricing", Description = "Check the box to exclude all menu items in this category from special pricing")]
        public bool? ExcludeFromSpecialPricing
        {
            get => _excludeFromSpecialPricing;
            set
            {
                if (Nullable.Equals(_excludeFromSpecialPricing, value)) return;
                _excludeFromSpecialPricing = value;
                OnPropertyChanged("ExcludeFromSpecialPricing");
            }
        }
        private bool? _excludeFromSpecialPricing;





        [System.ComponentModel.Category("Pricing")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Exclude From Event Pricing", Description = "Check the box to exclude all menu items in this category from event pricing")]
        public bool? ExcludeFromEventPricing
        {
            get => _excludeFromEventPricing;
            set
            {
                if (Nullable.Equals(_excludeFromEventPricing, value)) return;
                _excludeFromEventPricing = value;
                OnPropertyChanged("ExcludeFromEventPricing");
            }
        }
        private bool? _excludeFromEventPricing;






        /// <summary>
        /// The property name spells Takeout with a lower-case o, while the backing field uses
        /// _takeOutNonTaxable. The string passed to OnPropertyChanged matches the property, which
        /// is the name bindings listen for.
        /// </summary>
        [System.ComponentModel.Category("Pricing")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Takeout Non-Taxable", Description = "Check the box to charge no tax on any item in this menu category for order types that are set to charge for takeout containers")]
        public bool? TakeoutNonTaxable
        {
            get => _takeOutNonTaxable;
            set
            {
                if (Nullable.Equals(_takeOutNonTaxable, value)) return;
                _takeOutNonTaxable = value;
                OnPropertyChanged("TakeoutNonTaxable");
            }
        }
        private bool? _takeOutNonTaxable;



        #endregion


        #region Day/Time Availability

        /// <summary>
        /// Column(TypeName = "datetime2") maps this to the SQL Server datetime2 type. Like
        /// DateTime, that type's range starts at year 1, so DateTime.MinValue can be stored.
        /// </summary>
        [System.ComponentModel.Category("Day/Time Availability")]
        [Column(TypeName = "datetime2")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Time On", Description = "Enable this menu item after the specified time. Set equal to Time Off value if the menu item is always available.")]
        public DateTime? TimeOn
        {
            get => _timeOn;
            set
            {
                // DateTime equality compares ticks only. A value with the same ticks but a
                // different Kind counts as equal, so the setter returns and the old Kind is kept.
                if (Nullable.Equals(_timeOn, value)) return;
                _timeOn = value;
                OnPropertyChanged("TimeOn");
            }
        }
        private DateTime? _timeOn;




        /// <summary>
        /// Same storage rules as TimeOn. The two values are independent, and no check keeps TimeOff
        /// later than TimeOn.
        /// </summary>
        [System.ComponentModel.Category("Day/Time Availability")]
        [Column(TypeName = "datetime2")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Time Off", Description = "Disable this menu item after the specified time. Set equal to Time On value if the menu item is always available.")]
        public DateTime? TimeOff
        {
            get => _timeOff;
            set
            {
                if (Nullable.Equals(_timeOff, value)) return;
                _timeOff = value;
                OnPropertyChanged("TimeOff");
            }
        }
        private DateTime? _timeOff;




        /// <summary>
        /// Day1 through Day7 are seven separate bool? flags rather than a collection, and this
        /// class does not map them to DayOfWeek values.
        /// </summary>
        [System.ComponentModel.Category("Day/Time Availability")]
        [System.ComponentModel.DataAnnotations.Display(Description = "Menu category is enabled on the selected weekday")]
        public bool? Day1
        {
            get => _day1;
            set
            {
                if (Nullable.Equals(_day1, value)) return;
                _day1 = value;
                OnPropertyChanged("Day1");

            }
        }
        /// <summary>
        /// Starts false rather than null, so the flag already has a definite value before the
        /// constructor body runs.
        /// </summary>
        private bool? _day1 = false;





        [System.ComponentModel.Category("Day/Time Availability")]
        [System.ComponentModel.DataAnnotations.Display(Description = "Menu category is enabled on the selected weekday")]
        public bool? Day2
        {
            get => _day2;
            set
            {
                if (Nullable.Equals(_day2, value)) return;
                _day2 = value;
                OnPropertyChanged("Day2");

            }
        }
        private bool? _day2 = false;





        [System.ComponentModel.Category("Day/Time Availability")]
        [System.ComponentModel.DataAnnotations.Display(Description = "Menu category is enabled on the selected weekday")]
        public bool? Day3
        {
            get => _day3;
            set
            {
                if (Nullable.Equals(_day3, value)) return;
                _day3 = value;
                OnPropertyChanged("Day3");

            }
        }
        private bool? _day3 = false;




        [System.ComponentModel.Category("Day/Time Availability")]
        [System.ComponentModel.DataAnnotations.Display(Description = "Menu category is enabled on the selected weekday")]
        public bool? Day4
        {
            get => _day4;
            set
            {
                if (Nullable.Equals(_day4, value)) return;
                _day4 = value;
                OnPropertyChanged("Day4");

            }
        }
        private bool? _day4 = false;





        [System.ComponentModel.Category("Day/Time Availability")]
        [System.ComponentModel.DataAnnotations.Display(Description = "Menu category is enabled on the selected weekday")]
        public bool? Day5
        {
            get => _day5;
            set
            {
                if (Nullable.Equals(_day5, value)) return;
                _day5 = value;
                OnPropertyChanged("Day5");

            }
        }
        private bool? _day5 = false;





        [System.ComponentModel.Category("Day/Time Availability")]
        [System.ComponentModel.DataAnnotations.Display(Description = "Menu category is enabled on the selected weekday")]
        public bool? Day6
        {
            get => _day6;
            set
            {
                if (Nullable.Equals(_day6, value)) return;
                _day6 = value;
                OnPropertyChanged("Day6");

            }
        }
        private bool? _day6 = false;





        /// <summary>
        /// This is the last of the seven day flags, with the same storage and notice rules as Day1.
        /// </summary>
        [System.ComponentModel.Category("Day/Time Availability")]
        [System.ComponentModel.DataAnnotations.Display(Description = "Menu category is enabled on the selected weekday")]
        public bool? Day7
        {
            get => _day7;
            set
            {
                if (Nullable.Equals(_day7, value)) return;
                _day7 = value;
                OnPropertyChanged("Day7");

            }
        }
        private bool? _day7 = false;

        #endregion


        #region Upcharges

        /// <summary>
        /// Each of the six upcharges is a group of five properties: the enabled flag, Desc, Prefix,
        /// Suffix and Inventory. The groups are numbered 1 to 6 in their names and are otherwise
        /// identical in code.
        /// </summary>
        [System.ComponentModel.Category("Upcharges")] 
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 1 Enabled", Description = "Check the box to enable the upcharge")]
        public bool? Upcharge1
        {
            get => _upcharge1;
            set
            {
                if (Nullable.Equals(_upcharge1, value)) return;
                _upcharge1 = value;
                OnPropertyChanged("Upcharge1");
            }
        }
        /// <summary>
        /// Initialized to false, matching the constructor's value, so this flag does not start as
        /// null.
        /// </summary>
        private bool? _upcharge1 = false;




        /// <summary>
        /// Limited to 50 characters by the StringLength attribute, but the setter stores longer
        /// text unchanged.
        /// </summary>
        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 1 Description", Description = "Enter a brief description to appear on the order entry screen button")]
        public string Upcharge1Desc
        {
            get => _upcharge1Desc;
            set
            {
                if (string.Equals(_upcharge1Desc, value)) return;
                _upcharge1Desc = value;
                OnPropertyChanged("Upcharge1Desc");
            }
        }
        private string _upcharge1Desc;




        /// <summary>
        /// Prefix and Suffix are stored separately from Desc. This class never joins them with any
        /// item name.
        /// </summary>
        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 1 Prefix", Description = "Enter the text to appear before the bar menu item name when displayed on the order entry screen, customer receipt and prep ticket")]
        public string Upcharge1Prefix
        {
            get => _upcharge1Prefix;
            set
            {
                if (string.Equals(_upcharge1Prefix, value)) return;
                _upcharge1Prefix = value;
                OnPropertyChanged("Upcharge1Prefix");
            }
        }
        private string _upcharge1Prefix;




        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 1 Suffix", Description = "Enter the text to appear after the bar menu item name when displayed on the order entry screen, customer receipt and prep ticket")]
        public string Upcharge1Suffix
        {
            get => _upcharge1Suffix;
            set
            {
                if (string.Equals(_upcharge1Suffix, value)) return;
                _upcharge1Suffix = value;
                OnPropertyChanged("Upcharge1Suffix");
            }
        }
        private string _upcharge1Suffix;




        /// <summary>
        /// The setter stores any double, including negatives and NaN, without checks. The
        /// constructor sets this to 0.
        /// </summary>
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 1 Inventory Adjustment", Description = "Enter the multiplier to use when calculating the bar menu item inventory usage. Set to 1 if the upcharge does not affect the inventory.")]
        public double? Upcharge1Inventory
        {
            get => _upcharge1Inventory;
            set
            {
                if (Nullable.Equals(_upcharge1Inventory, value)) return;
                _upcharge1Inventory = value;
                OnPropertyChanged("Upcharge1Inventory");
            }
        }
        /// <summary>
        /// Null until the constructor stores 0.0 through the setter, which raises a notice no
        /// handler can yet receive.
        /// </summary>
        private double? _upcharge1Inventory;







        /// <summary>
        /// Upcharge 2 repeats the Upcharge 1 pattern with its own backing fields. Nothing ties its
        /// values to the first group.
        /// </summary>
        [System.ComponentModel.Category("Upcharges")] 
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 2 Enabled", Description = "Check the box to enable the upcharge")]
        public bool? Upcharge2
        {
            get => _upcharge2;
            set
            {
                if (Nullable.Equals(_upcharge2, value)) return;
                _upcharge2 = value;
                OnPropertyChanged("Upcharge2");
            }
        }
        private bool? _upcharge2 = false;




        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 2 Description", Description = "Enter a brief description to appear on the order entry screen button")]
        public string Upcharge2Desc
        {
            get => _upcharge2Desc;
            set
            {
                if (string.Equals(_upcharge2Desc, value)) return;
                _upcharge2Desc = value;
                OnPropertyChanged("Upcharge2Desc");
            }
        }
        private string _upcharge2Desc;



        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 2 Prefix", Description = "Enter the text to appear before the bar menu item name when displayed on the order entry screen, customer receipt and prep ticket")]
        public string Upcharge2Prefix
        {
            get => _upcharge2Prefix;
            set
            {
                if (string.Equals(_upcharge2Prefix, value)) return;
                _upcharge2Prefix = value;
                OnPropertyChanged("Upcharge2Prefix");
            }
        }
        private string _upcharge2Prefix;



        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 2 Suffix", Description = "Enter the text to appear after the bar menu item name when displayed on the order entry screen, customer receipt and prep ticket")]
        public string Upcharge2Suffix
        {
            get => _upcharge2Suffix;
            set
            {
                if (string.Equals(_upcharge2Suffix, value)) return;
                _upcharge2Suffix = value;
                OnPropertyChanged("Upcharge2Suffix");
            }
        }
        private string _upcharge2Suffix;



        /// <summary>
        /// Like Upcharge1Inventory, any double or null is stored without a range check.
        /// </summary>
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 2 Inventory Adjustment", Description = "Enter the multiplier to use when calculating the bar menu item inventory usage. Set to 1 if the upcharge does not affect the inventory.")]
        public double? Upcharge2Inventory
        {
            get => _upcharge2Inventory;
            set
            {
                if (Nullable.Equals(_upcharge2Inventory, value)) return;
                _upcharge2Inventory = value;
                OnPropertyChanged("Upcharge2Inventory");
            }
        }
        private double? _upcharge2Inventory;







        /// <summary>
        /// Third upcharge group, with the same five-property pattern and the same defaults from the
        /// constructor.
        /// </summary>
        [System.ComponentModel.Category("Upcharges")] 
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 3 Enabled", Description = "Check the box to enable the upcharge")]
        public bool? Upcharge3
        {
            get => _upcharge3;
            set
            {
                if (Nullable.Equals(_upcharge3, value)) return;
                _upcharge3 = value;
                OnPropertyChanged("Upcharge3");
            }
        }
        private bool? _upcharge3 = false;




        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 3 Description", Description = "Enter a brief description to appear on the order entry screen button")]
        public string Upcharge3Desc
        {
            get => _upcharge3Desc;
            set
            {
                if (string.Equals(_upcharge3Desc, value)) return;
                _upcharge3Desc = value;
                OnPropertyChanged("Upcharge3Desc");
            }
        }
        private string _upcharge3Desc;



        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 3 Prefix", Description = "Enter the text to appear before the bar menu item name when displayed on the order entry screen, customer receipt and prep ticket")]
        public string Upcharge3Prefix
        {
            get => _upcharge3Prefix;
            set
            {
                if (string.Equals(_upcharge3Prefix, value)) return;
                _upcharge3Prefix = value;
                OnPropertyChanged("Upcharge3Prefix");
            }
        }
        private string _upcharge3Prefix;



        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 3 Suffix", Description = "Enter the text to appear after the bar menu item name when displayed on the order entry screen, customer receipt and prep ticket")]
        public string Upcharge3Suffix
        {
            get => _upcharge3Suffix;
            set
            {
                if (string.Equals(_upcharge3Suffix, value)) return;
                _upcharge3Suffix = value;
                OnPropertyChanged("Upcharge3Suffix");
            }
        }
        private string _upcharge3Suffix;



        /// <summary>
        /// This value is independent of the other upcharge multipliers. Setting one does not change
        /// or check the others.
        /// </summary>
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 3 Inventory Adjustment", Description = "Enter the multiplier to use when calculating the bar menu item inventory usage. Set to 1 if the upcharge does not affect the inventory.")]
        public double? Upcharge3Inventory
        {
            get => _upcharge3Inventory;
            set
            {
                if (Nullable.Equals(_upcharge3Inventory, value)) return;
                _upcharge3Inventory = value;
                OnPropertyChanged("Upcharge3Inventory");
            }
        }
        private double? _upcharge3Inventory;







        /// <summary>
        /// Fourth upcharge group; its flag is initialized to false at the field, like the others.
        /// </summary>
        [System.ComponentModel.Category("Upcharges")]  
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 4 Enabled", Description = "Check the box to enable the upcharge")]
        public bool? Upcharge4
        {
            get => _upcharge4;
            set
            {
                if (Nullable.Equals(_upcharge4, value)) return;
                _upcharge4 = value;
                OnPropertyChanged("Upcharge4");
            }
        }
        private bool? _upcharge4 = false;




        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 4 Description", Description = "Enter a brief description to appear on the order entry screen button")]
        public string Upcharge4Desc
        {
            get => _upcharge4Desc;
            set
            {
                if (string.Equals(_upcharge4Desc, value)) return;
                _upcharge4Desc = value;
                OnPropertyChanged("Upcharge4Desc");
            }
        }
        private string _upcharge4Desc;




        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 4 Prefix", Description = "Enter the text to appear before the bar menu item name when displayed on the order entry screen, customer receipt and prep ticket")]
        public string Upcharge4Prefix
        {
            get => _upcharge4Prefix;
            set
            {
                if (string.Equals(_upcharge4Prefix, value)) return;
                _upcharge4Prefix = value;
                OnPropertyChanged("Upcharge4Prefix");
            }
        }
        private string _upcharge4Prefix;




        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 4 Suffix", Description = "Enter the text to appear after the bar menu item name when displayed on the order entry screen, customer receipt and prep ticket")]
        public string Upcharge4Suffix
        {
            get => _upcharge4Suffix;
            set
            {
                if (string.Equals(_upcharge4Suffix, value)) return;
                _upcharge4Suffix = value;
                OnPropertyChanged("Upcharge4Suffix");
            }
        }
        private string _upcharge4Suffix;




        /// <summary>
        /// Starts null, then 0.0 from the constructor. Assigning 0 again later raises no notice
        /// because the values compare equal.
        /// </summary>
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 4 Inventory Adjustment", Description = "Enter the multiplier to use when calculating the bar menu item inventory usage. Set to 1 if the upcharge does not affect the inventory.")]
        public double? Upcharge4Inventory
        {
            get => _upcharge4Inventory;
            set
            {
                if (Nullable.Equals(_upcharge4Inventory, value)) return;
                _upcharge4Inventory = value;
                OnPropertyChanged("Upcharge4Inventory");
            }
        }
        private double? _upcharge4Inventory;







        /// <summary>
        /// Fifth upcharge group, with the same rules as the first.
        /// </summary>
        [System.ComponentModel.Category("Upcharges")]  
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 5 Enabled", Description = "Check the box to enable the upcharge")]
        public bool? Upcharge5
        {
            get => _upcharge5;
            set
            {
                if (Nullable.Equals(_upcharge5, value)) return;
                _upcharge5 = value;
                OnPropertyChanged("Upcharge5");
            }
        }
        private bool? _upcharge5 = false;




        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 5 Description", Description = "Enter a brief description to appear on the order entry screen button")]
        public string Upcharge5Desc
        {
            get => _upcharge5Desc;
            set
            {
                if (string.Equals(_upcharge5Desc, value)) return;
                _upcharge5Desc = value;
                OnPropertyChanged("Upcharge5Desc");
            }
        }
        private string _upcharge5Desc;




        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 5 Prefix", Description = "Enter the text to appear before the bar menu item name when displayed on the order entry screen, customer receipt and prep ticket")]
        public string Upcharge5Prefix
        {
            get => _upcharge5Prefix;
            set
            {
                if (string.Equals(_upcharge5Prefix, value)) return;
                _upcharge5Prefix = value;
                OnPropertyChanged("Upcharge5Prefix");
            }
        }
        private string _upcharge5Prefix;




        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 5 Suffix", Description = "Enter the text to appear after the bar menu item name when displayed on the order entry screen, customer receipt and prep ticket")]
        public string Upcharge5Suffix
        {
            get => _upcharge5Suffix;
            set
            {
                if (string.Equals(_upcharge5Suffix, value)) return;
                _upcharge5Suffix = value;
                OnPropertyChanged("Upcharge5Suffix");
            }
        }
        private string _upcharge5Suffix;




        /// <summary>
        /// The fifth group's multiplier, stored as given with no bound.
        /// </summary>
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 5 Inventory Adjustment", Description = "Enter the multiplier to use when calculating the bar menu item inventory usage. Set to 1 if the upcharge does not affect the inventory.")]
        public double? Upcharge5Inventory
        {
            get => _upcharge5Inventory;
            set
            {
                if (Nullable.Equals(_upcharge5Inventory, value)) return;
                _upcharge5Inventory = value;
                OnPropertyChanged("Upcharge5Inventory");
            }
        }
        private double? _upcharge5Inventory;








        /// <summary>
        /// This is the sixth and last upcharge group. No seventh set of properties exists, so code
        /// that walks these groups by number stops at 6.
        /// </summary>
        [System.ComponentModel.Category("Upcharges")] 
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 6 Enabled", Description = "Check the box to enable the upcharge")]
        public bool? Upcharge6
        {
            get => _upcharge6;
            set
            {
                if (Nullable.Equals(_upcharge6, value)) return;
                _upcharge6 = value;
                OnPropertyChanged("Upcharge6");
            }
        }
        private bool? _upcharge6 = false;




        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 6 Description", Description = "Enter a brief description to appear on the order entry screen button")]
        public string Upcharge6Desc
        {
            get => _upcharge6Desc;
            set
            {
                if (string.Equals(_upcharge6Desc, value)) return;
                _upcharge6Desc = value;
                OnPropertyChanged("Upcharge6Desc");
            }
        }
        private string _upcharge6Desc;




        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 6 Prefix", Description = "Enter the text to appear before the bar menu item name when displayed on the order entry screen, customer receipt and prep ticket")]
        public string Upcharge6Prefix
        {
            get => _upcharge6Prefix;
            set
            {
                if (string.Equals(_upcharge6Prefix, value)) return;
                _upcharge6Prefix = value;
                OnPropertyChanged("Upcharge6Prefix");
            }
        }
        private string _upcharge6Prefix;




        [StringLength(50)]
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 6 Suffix", Description = "Enter the text to appear after the bar menu item name when displayed on the order entry screen, customer receipt and prep ticket")]
        public string Upcharge6Suffix
        {
            get => _upcharge6Suffix;
            set
            {
                if (string.Equals(_upcharge6Suffix, value)) return;
                _upcharge6Suffix = value;
                OnPropertyChanged("Upcharge6Suffix");
            }
        }
        private string _upcharge6Suffix;



        /// <summary>
        /// The final inventory multiplier. Like the other five, it reads 0 on a new record.
        /// </summary>
        [System.ComponentModel.Category("Upcharges")]
        [System.ComponentModel.DataAnnotations.Display(Name = "Upcharge 6 Inventory Adjustment", Description = "Enter the multiplier to use when calculating the bar menu item inventory usage. Set to 1 if the upcharge does not affect the inventory.")]
        public double? Upcharge6Inventory
        {
            get => _upcharge6Inventory;
            set
            {
                if (Nullable.Equals(_upcharge6Inventory, value)) return;
                _upcharge6Inventory = value;
                OnPropertyChanged("Upcharge6Inventory");
            }
        }
        private double? _upcharge6Inventory;



        #endregion




        #region Reporting

        /// <summary>
        /// Primary key for the table. It is marked read-only for property editors, but the setter
        /// is still public so it can be filled when a record is loaded.
        /// </summary>
        [System.ComponentModel.DataAnnotations.Display(Name = "Id", Description = "Read-only unique identifier used for custom sql queries and reports")]
        [System.ComponentModel.Category("Reporting")]
        [ReadOnly(true)]
        [System.ComponentModel.DataAnnotations.Key]
        public int MenuCategoryId
        {
            get => _menuCategoryId;
            set
            {
                // Plain int comparison, so 0 is both the default and an ordinary comparable value.
                // The constructor leaves this at 0.
                if (_menuCategoryId == value) return;
                _menuCategoryId = value;
                OnPropertyChanged("MenuCategoryId");
            }
        }
        private int _menuCategoryId;


        #endregion




        /// <summary>
        /// Has no Display or Category attribute, unlike the settings above. It defaults to 0 at the
        /// field.
        /// </summary>
        public int? MenuId
        {
            get => _menuId;
            set
            {
                if (Nullable.Equals(_menuId, value)) return;
                _menuId = value;
                OnPropertyChanged("MenuId");
            }
        }
        private int? _menuId = 0;




        /// <summary>
        /// An int? with a 0 initializer. This class does not load BitmapImage or VectorImage from
        /// this id.
        /// </summary>
        public int? ButtonImageId
        {
            get => _buttonImageId;
            set
            {
                if (Nullable.Equals(_buttonImageId, value)) return;
                _buttonImageId = value;
                OnPropertyChanged("ButtonImageId");
            }
        }
        private int? _buttonImageId = 0;





        #region Button Style

        /// <summary>
        /// Style text is stored as given. The setter does not check that the text names a color.
        /// </summary>
        [StringLength(50)]
        public string dnButtonBackground
        {
            get => _dnButtonBackground;
            set
            {
                if (string.Equals(_dnButtonBackground, value)) return;
                _dnButtonBackground = value;
                OnPropertyChanged("dnButtonBackground");
            }
        }
        /// <summary>
        /// This matches the constructor's value, so that assignment raises nothing.
        /// </summary>
        private string _dnButtonBackground = "DarkGoldenrod";





        [StringLength(50)]
        public string dnButtonImagePathFill
        {
            get => _dnButtonImagePathFill;
            set
            {
                if (string.Equals(_dnButtonImagePathFill, value)) return;
                _dnButtonImagePathFill = value;
                OnPropertyChanged("dnButtonImagePathFill");
            }
        }

        /// <summary>
        /// Also matches the constructor's "White", so the constructor's assignment returns early.
        /// </summary>
        private string _dnButtonImagePathFill = "White";



        [StringLength(50)]
        public string dnButtonForeground
        {
            get => _dnButtonForeground;
            set
            {
                if (string.Equals(_dnButtonForeground, value)) return;
                _dnButtonForeground = value;
                OnPropertyChanged("dnButtonForeground");
            }
        }
        /// <summary>
        /// The constructor assigns "White". The comparison is case-sensitive, so that assignment
        /// replaces this initial value.
        /// </summary>
        private string _dnButtonForeground = "white";




        /// <summary>
        /// An int? with a 0 initializer that matches the constructor, so a new record reports 0
        /// without any notice.
        /// </summary>
        public int? dnImageType
        {
            get => _dnImageType;
            set
            {
                if (Nullable.Equals(_dnImageType, value)) return;
                _dnImageType = value;
                OnPropertyChanged("dnImageType");
            }
        }
        private int? _dnImageType = 0;




        public int? dnImagePathId
        {
            get => _dnImagePathId;
            set
            {
                if (Nullable.Equals(_dnImagePathId, value)) return;
                _dnImagePathId = value;
                OnPropertyChanged("dnImagePathId");
            }
        }
        private int? _dnImagePathId = 0;





        #region Currently used images

        /// <summary>
        /// No size limit is set here. The setter keeps the array reference it is given, so changing
        /// that array's contents later changes what this property returns without raising a notice.
        /// </summary>
        public byte[] BitmapImage
        {
            get => _bitmapImage;
            set
            {
                // On arrays, Equals compares references. A new array holding the same bytes still
                // counts as a change and raises a notice.
                if (Equals(_bitmapImage, value)) return;
                _bitmapImage = value;
                OnPropertyChanged("BitmapImage");
            }
        }
        private byte[] _bitmapImage;



        /// <summary>
        /// This text has no StringLength attribute, unlike most strings here, so no length limit is
        /// declared for it.
        /// </summary>
        public string VectorImage
        {
            get => _vectorImage;
            set
            {
                if (string.Equals(_vectorImage, value)) return;
                _vectorImage = value;
                OnPropertyChanged("VectorImage");
            }
        }
        private string _vectorImage;

        #endregion

        #endregion



        #region Unmapped Columns

        /// <summary>
        /// Not stored in the database. This value is held separately from TimeOn and is not kept in
        /// step with it by this class.
        /// </summary>
        [NotMapped]
        public TimeSpan TimeSpanOn
        {
            get => _timeSpanOn ;
            set
            {
                // Compares the two durations by value, so assigning an equal TimeSpan raises no
                // notice.
                if (TimeSpan.Equals(_timeSpanOn, value)) return;
                _timeSpanOn = value;
                OnPropertyChanged("TimeSpanOn");
            }
        }
        /// <summary>
        /// Defaults to TimeSpan.Zero, and the constructor does not set it.
        /// </summary>
        private TimeSpan _timeSpanOn;



        /// <summary>
        /// Not stored in the database, and not kept in step with TimeOff by this class.
        /// </summary>
        [NotMapped]
        public TimeSpan TimeSpanOff
        {
            get => _timeSpanOff;
            set
            {
                // Compares by ticks, the same as TimeSpanOn, so an equal duration returns early.
                if (TimeSpan.Equals(_timeSpanOff, value)) return;
                _timeSpanOff = value;
                OnPropertyChanged("TimeSpanOff");
            }
        }
        private TimeSpan _timeSpanOff;



        /// <summary>
        /// Text held only on the instance. This class never fills it.
        /// </summary>
        [NotMapped]
        public string ItemName
        {
            get => _itemName;
            set
            {
                if (string.Equals(_itemName, value)) return;
                _itemName = value;
                OnPropertyChanged("ItemName");
            }
        }
        private string _itemName;




        /// <summary>
        /// Also held only on the instance, stored as plain text without parsing.
        /// </summary>
        [NotMapped]
        public string ButtonPathData
        {
            get => _buttonPathData;
            set
            {
                if (string.Equals(_buttonPathData, value)) return;
                _buttonPathData = value;
                OnPropertyChanged("ButtonPathData");
            }
        }
        private string _buttonPathData;



        /// <summary>
        /// Not stored in the database. Nothing in this class fills it from dnButtonBackground.
        /// </summary>
        [NotMapped]
        public string OriginaldnButtonBackground
        {
            get => _originaldnButtonBackground;
            set
            {
                if (string.Equals(_originaldnButtonBackground, value)) return;
                _originaldnButtonBackground = value;
                OnPropertyChanged("OriginaldnButtonBackground");
            }
        }
        private string _originaldnButtonBackground;



        /// <summary>
        /// Like OriginaldnButtonBackground, this is held only in memory and is never copied from
        /// dnButtonForeground by this class.
        /// </summary>
        [NotMapped]
        public string OriginaldnButtonForeground
        {
            get => _originaldnButtonForeground;
            set
            {
                if (string.Equals(_originaldnButtonForeground, value)) return;
                _originaldnButtonForeground = value;
                OnPropertyChanged("OriginaldnButtonForeground");
            }
        }
        private string _originaldnButtonForeground;










        #region WEBOO SPECIFIC


        /// <summary>
        /// Limited to 50 characters by the attribute. The constructor makes it empty, not null.
        /// </summary>
        [StringLength(50)]
        public string Language2 
        {
            get => _language2;
            set
            {
                if (string.Equals(_language2, value)) return;
                _language2 = value;
                OnPropertyChanged("Language2");
            }
        }
        private string _language2;





        #region Sync Fields

        /// <summary>
        /// Uses the == operator on the Guid value, so an equal identifier raises no notice.
        /// </summary>
        public Guid RowGuid 
        {
            get => _rowGuid;
            set
            {
                if (_rowGuid == value) return;
                _rowGuid = value;
                OnPropertyChanged("RowGuid");
            }
        }
        private Guid _rowGuid;




        /// <summary>
        /// Three-state flag that the constructor sets to false. Null is still possible if it is
        /// assigned later.
        /// </summary>
        public bool? IsSynced
        {
            get => _isSynced;
            set
            {
                if (Nullable.Equals(_isSynced, value)) return;
                _isSynced = value;
                OnPropertyChanged("IsSynced");
            }
        }
        private bool? _isSynced ;



        #endregion



        #region NOT Database Fields

        /// <summary>
        /// Not stored in the database. This class never sets it, so it stays null until assigned.
        /// </summary>
        [NotMapped]
        public string StoreId 
        {
            get => _storeId;
            set
            {
                if (string.Equals(_storeId, value)) return;
                _storeId = value;
                OnPropertyChanged("StoreId");
            }
        }
        private string _storeId;

        /// <summary>
        /// Not mapped and never set by this class, so it stays null until assigned, like StoreId.
        /// </summary>
        [NotMapped]
        public string MerchantId 
        {
            get => _merchantId;
            set
            {
                if (string.Equals(_merchantId, value)) return;
                _merchantId = value;
                OnPropertyChanged("MerchantId");
            }
        }
        private string _merchantId;

        /// <summary>
        /// Another NotMapped string left null by this class. Its setter follows the same ordinal
        /// comparison as the other text properties.
        /// </summary>
        [NotMapped]
        public string HugoTaxonomyId 
        {
            get => _hugoTaxonomyId;
            set
            {
                if (string.Equals(_hugoTaxonomyId, value)) return;
                _hugoTaxonomyId = value;
                OnPropertyChanged("HugoTaxonomyId");
            }
        }
        private string _hugoTaxonomyId;


        /// <summary>
        /// Not stored in the database. Besides being set directly, it is set by the MenuTypeId
        /// setter, so assigning it by hand can leave it out of step with MenuTypeId.
        /// </summary>
        [NotMapped]
        public bool IsBarMenu
        {
            get => _isBarMenu;
            set
            {
                // The MenuTypeId setter routes through this check, so its update also notifies
                // only on a real change. For example, a MenuTypeId change that leaves the result
                // false raises no IsBarMenu notice.
                if (_isBarMenu == value) return;
                _isBarMenu = value;
                OnPropertyChanged("IsBarMenu");
            }
        }
        private bool _isBarMenu;



        #endregion


        #endregion


        #endregion



        /// <summary>
        /// This is a field-like event that is null until the first handler is added. A handler
        /// added after construction receives every later change notice, but none of the
        /// constructor's.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Handlers run synchronously on the calling thread, in subscription order. With no
        /// subscribers, the null-conditional call does nothing.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            // The name passed in must match the property name exactly, or bindings listening for
            // that property will not update.
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(PropertyName));
        }

    }
}
