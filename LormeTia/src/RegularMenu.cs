/*
 * Holds one regular menu item as a data-annotated entity. The table mapping, validation and editor
 * metadata all read their rules from the attributes on each property, and the class raises change
 * notifications so that bound views refresh. Every property has the same shape: a private backing
 * field with a default, a getter that returns it, and a setter that returns early when the new
 * value equals the stored one. Otherwise the setter stores the value and then calls
 * OnPropertyChanged with the property's name as a string literal. Properties marked NotMapped hold
 * runtime-only data that is not stored in the table, and those also marked IgnoreDataMember are
 * left out of data-contract serialization as well. No setter checks its input; the validation
 * attributes only take effect when a validator is run over the object.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Runtime.Serialization;

namespace LormeTia
{
    /// <summary>
    /// The class has no explicit constructor, so every starting value comes from the field
    /// initializers, and those run again for each new instance. Its only state is the backing
    /// fields plus the PropertyChanged subscriber list; nothing is static or shared between
    /// instances.
    /// </summary>
    [Table("RegularMenu")]
    public class RegularMenu : INotifyPropertyChanged
    {
        /// <summary>
        /// Starts as an empty string rather than null. An empty name still fails Required and
        /// MinLength(1) once a validator runs, because Required rejects empty strings by default.
        /// The setter itself accepts null, empty or overlong names without complaint.
        /// </summary>
        string itemName = string.Empty;
        /// <summary>
        /// StringLength(255) caps the value for validation and, under the usual Entity Framework
        /// conventions, also sets the maximum column length. The ErrorMessage text is what a
        /// validator reports when the name is missing.
        /// </summary>
        [Required(ErrorMessage = "Item name required"), StringLength(255), MinLength(1)]
        [Category("General Settings"), Display(Name = "Item Name"), Description("Enter the name to appear on the order entry screen button and customer receipt")]
        public string ItemName
        {
            get { return itemName; }
            set
            {
                // String == compares contents ordinally. Assigning an equal string that is a
                // different instance raises nothing, but going from empty to null, or from null to
                // empty, counts as a change and notifies.
                if (itemName == value)
                {
                    return;
                }

                // The field is written before the event fires so that any handler reading ItemName
                // during the notification sees the new value. Reversing these two lines would hand
                // subscribers the old name.
                itemName = value;
                // The literal must match the property name exactly, because bindings and handlers
                // filter on this string. If the property is renamed without updating the literal,
                // listeners keep waiting for a name that is never raised.
                OnPropertyChanged("ItemName");
            }
        }

        /// <summary>
        /// StringLength(50) here is tighter than the 255 allowed for ItemName. A translated name
        /// can therefore fail validation even when the primary name of the same length passes.
        /// </summary>
        string language2 = string.Empty;
        [StringLength(50)]
        [Category("General Settings"), Display(Name = "Item Name (Language 2)"), Description("Enter the translated name of the regular menu item to appear on the order entry screen button and customer receipt")]
        public string Language2
        {
            get { return language2; }
            set
            {
                if (language2 == value)
                {
                    return;
                }

                language2 = value;
                OnPropertyChanged("Language2");
            }
        }

        /// <summary>
        /// Nullable, but it defaults to 0, so a new item refers to category 0 rather than to no
        /// category. Lifted == treats null and 0 as different, so moving between them raises a
        /// notification.
        /// </summary>
        int? menuCategoryId = 0;
        [Category("General Settings"), Display(Name = "Menu Category"), Description("Select the menu category")]
        public int? MenuCategoryId
        {
            get { return menuCategoryId; }
            set
            {
                if (menuCategoryId == value)
                {
                    return;
                }

                menuCategoryId = value;
                OnPropertyChanged("MenuCategoryId");
            }
        }

        /// <summary>
        /// A bool? has three states. Under lifted comparison null == false is false, so setting
        /// false on a field that holds null notifies. The advice in the description about modifiers
        /// is not checked by this setter or by ModifierGroups.
        /// </summary>
        bool? retailFavorite = false;
        [Category("General Settings"), Display(Name = "Add to Retail Favorites"), Description("Check the box to add the menu item to the Retail Favorites list. Do not add any menu item with modifiers to the list.")]
        public bool? RetailFavorite
        {
            get { return retailFavorite; }
            set
            {
                if (retailFavorite == value)
                {
                    return;
                }

                retailFavorite = value;
                OnPropertyChanged("RetailFavorite");
            }
        }

        /// <summary>
        /// Like the other text settings, it defaults to empty so readers get "" rather than null
        /// until a value is assigned.
        /// </summary>
        string prepText = string.Empty;
        [StringLength(50)]
        [Category("General Settings"), Display(Name = "Prep Text"), Description("Enter the text to print on the prep ticket and remote display")]
        public string PrepText
        {
            get { return prepText; }
            set
            {
                if (prepText == value)
                {
                    return;
                }

                prepText = value;
                OnPropertyChanged("PrepText");
            }
        }

        string prepTextLanguage2 = string.Empty;
        [StringLength(50)]
        [Category("General Settings"), Display(Name = "Prep Text (Language 2)"), Description("Enter the prep text to appear on multilingual prep tickets")]
        public string PrepTextLanguage2
        {
            get { return prepTextLanguage2; }
            set
            {
                if (prepTextLanguage2 == value)
                {
                    return;
                }

                prepTextLanguage2 = value;
                OnPropertyChanged("PrepTextLanguage2");
            }
        }

        /// <summary>
        /// Stored as a plain int. The choices named in the description have no enum or range check
        /// here, so any integer, negatives included, is accepted and notified.
        /// </summary>
        int? visibility = 0;
        [Category("General Settings"), Display(Name = "Visibility"), Description("Select the button visibility on the order entry screen. The button can be visible, hidden, or act as a spacer to separate the surrounding buttons")]
        public int? Visibility
        {
            get { return visibility; }
            set
            {
                if (visibility == value)
                {
                    return;
                }

                visibility = value;
                OnPropertyChanged("Visibility");
            }
        }

        /// <summary>
        /// Any int is accepted, and nothing here stops two items from holding the same position.
        /// How ties are ordered is left to whatever sorts the buttons.
        /// </summary>
        int? buttonPosition = 0;
        [Category("General Settings"), Display(Name = "Button Position"), Description("This value determines the order in which the order type will appear on the main screen. This setting does not apply when menu items are ordered alphabetically.")]
        public int? ButtonPosition
        {
            get { return buttonPosition; }
            set
            {
                if (buttonPosition == value)
                {
                    return;
                }

                buttonPosition = value;
                OnPropertyChanged("ButtonPosition");
            }
        }

        /// <summary>
        /// An unconstrained int with a default of 0, like Visibility; the setter maps no value to a
        /// meaning.
        /// </summary>
        int? availability = 0;
        [Category("General Settings"), Display(Name = "Availability"), Description("The menu item availability can be set to in-store only, online ordering only or both")]
        public int? Availability
        {
            get { return availability; }
            set
            {
                if (availability == value)
                {
                    return;
                }

                availability = value;
                OnPropertyChanged("Availability");
            }
        }

        /// <summary>
        /// Money is held as double?, so == compares exact binary values. Assigning 0.1 + 0.2 after
        /// 0.3 counts as a change, because the sum is 0.30000000000000004. NaN never equals itself,
        /// so assigning NaN notifies every time, even over an existing NaN.
        /// </summary>
        double? price = 0;
        [Category("Pricing"), Display(Name = "Price", Description = "Enter the regular price. Vat tax users should include tax in the price.")]
        public double? Price
        {
            get { return price; }
            set
            {
                if (price == value)
                {
                    return;
                }

                price = value;
                OnPropertyChanged("Price");
            }
        }

        /// <summary>
        /// This is non-nullable, and it is the only numeric field whose default is not 0. A new
        /// item starts at tax rate id 1, and readers never have to handle null.
        /// </summary>
        int taxRateId = 1;
        [Category("Pricing"), Display(Name = "Tax Rate", Description = "Select the sales tax rate.")]
        public int TaxRateId
        {
            get { return taxRateId; }
            set
            {
                if (taxRateId == value)
                {
                    return;
                }

                taxRateId = value;
                OnPropertyChanged("TaxRateId");
            }
        }

        /// <summary>
        /// ContainerCharge and Deposit are independent values, each defaulting to 0. The condition
        /// in their descriptions is not applied anywhere in this class; both are stored exactly as
        /// given.
        /// </summary>
        double? containerCharge = 0;
        [Category("Pricing"), Display(Name = "Container Charge", Description = "Amount to charge for the takeout container. The container charge is applied only if order type is set to charge for takeout containers.")]
        public double? ContainerCharge
        {
            get { return containerCharge; }
            set
            {
                if (containerCharge == value)
                {
                    return;
                }

                containerCharge = value;
                OnPropertyChanged("ContainerCharge");
            }
        }

        double? deposit = 0;
        [Category("Pricing"), Display(Name = "Bottle Deposit", Description = "Amount to charge for the bottle deposit. The bottle deposit is applied only if order type is set to charge for takeout containers.")]
        public double? Deposit
        {
            get { return deposit; }
            set
            {
                if (deposit == value)
                {
                    return;
                }

                deposit = value;
                OnPropertyChanged("Deposit");
            }
        }

        /// <summary>
        /// Kept as text, so leading zeros in a scanned code survive. The empty default means an
        /// item without a SKU reports "" rather than null.
        /// </summary>
        string sKU = string.Empty;
        [StringLength(50)]
        [Category("Pricing"), Display(Name = "SKU", Description = "Enter the barcode without the end sentinel")]
        public string SKU
        {
            get { return sKU; }
            set
            {
                if (sKU == value)
                {
                    return;
                }

                sKU = value;
                OnPropertyChanged("SKU");
            }
        }

        /// <summary>
        /// Has no initializer, so unlike most flags here it starts as null rather than false.
        /// TimeInterval also starts null, so a new item has no interval until one is assigned.
        /// </summary>
        bool? timeBased;
        [Category("Pricing"), Display(Name = "Time Based Pricing", Description = "Item is priced per the time interval selected below. For example, set the price to 10 cents and select the minute interval to charge 10 cents per minute.")]
        public bool? TimeBased
        {
            get { return timeBased; }
            set
            {
                if (timeBased == value)
                {
                    return;
                }

                timeBased = value;
                OnPropertyChanged("TimeBased");
            }
        }

        int? timeInterval;
        [Category("Pricing"), Display(Name = "Time Interval", Description = "Select the time interval to use when time based pricing is enabled. The accrued time is rounded up to the next unit. For example, when the interval is set to hours, 90 minutes is rounded up to 2 hours.")]
        public int? TimeInterval
        {
            get { return timeInterval; }
            set
            {
                if (timeInterval == value)
                {
                    return;
                }

                timeInterval = value;
                OnPropertyChanged("TimeInterval");
            }
        }

        /// <summary>
        /// Unlike the other pricing members, this has no Category or Display attributes. An editor
        /// driven by those attributes has no group, label or help text for it.
        /// </summary>
        double? bonusPrice = 0;
        public double? BonusPrice
        {
            get { return bonusPrice; }
            set
            {
                if (bonusPrice == value)
                {
                    return;
                }

                bonusPrice = value;
                OnPropertyChanged("BonusPrice");
            }
        }

        /// <summary>
        /// An int? holds only the number, so a PLU typed as 0042 is stored as 42 and loses its
        /// leading zeros. SKU is a string and keeps them.
        /// </summary>
        int? pLU = 0;
        [Category("Pricing"), Display(Name = "PLU", Description = "When using random-weight barcodes, enter the numeric PLU from the scale's PLU list.")]
        public int? PLU
        {
            get { return pLU; }
            set
            {
                if (pLU == value)
                {
                    return;
                }

                pLU = value;
                OnPropertyChanged("PLU");
            }
        }

        bool? priceByWeight = false;
        [Category("Pricing"), Display(Name = "Sold By Weight", Description = "Check the box to indicate that the item is sold by weight using a random-weight barcode")]
        public bool? PriceByWeight
        {
            get { return priceByWeight; }
            set
            {
                if (priceByWeight == value)
                {
                    return;
                }

                priceByWeight = value;
                OnPropertyChanged("PriceByWeight");
            }
        }

        /// <summary>
        /// Defaults to 0, while the description names 1 as the usual setting. The setter accepts
        /// any double, including 0 and negatives. Per the description, a price of 4.00 per half
        /// kilogram with a multiplier of 0.5 gives 8.00 per default unit.
        /// </summary>
        double? priceByWeightMultiplier = 0;
        [Category("Pricing"), Display(Name = "Price By Weight Multiplier", Description = "The menu item price is divided by the multiplier to determine the price per scale unit. For example, if the default unit of weight is the kilogram and the item price is per 1/2 kilogram, enter .5.  In most cases the item is sold by the default weight and the multiplier should be set to 1.")]
        public double? PriceByWeightMultiplier
        {
            get { return priceByWeightMultiplier; }
            set
            {
                if (priceByWeightMultiplier == value)
                {
                    return;
                }

                priceByWeightMultiplier = value;
                OnPropertyChanged("PriceByWeightMultiplier");
            }
        }

        /// <summary>
        /// Limited to 50 characters by StringLength, with an empty default so the receipt text has
        /// nothing to append until a suffix is set.
        /// </summary>
        string priceByWeightSuffix = string.Empty;
        [StringLength(50)]
        [Category("Pricing"), Display(Name = "Price By Weight Suffix", Description = "Text value to print after the item name on the customer receipt.")]
        public string PriceByWeightSuffix
        {
            get { return priceByWeightSuffix; }
            set
            {
                if (priceByWeightSuffix == value)
                {
                    return;
                }

                priceByWeightSuffix = value;
                OnPropertyChanged("PriceByWeightSuffix");
            }
        }

        /// <summary>
        /// The four Exclude flags are independent nullable bools defaulting to false. This class
        /// computes no pricing, so which exclusions apply when several are set is decided wherever
        /// they are read.
        /// </summary>
        bool? excludeFromSpecialPricing = false;
        [Category("Pricing"), Display(Name = "Exclude From Special Pricing", Description = "If checked, item will be ignored when calculating special pricing, even when the item has a special price definition that is in effect.")]
        public bool? ExcludeFromSpecialPricing
        {
            get { return excludeFromSpecialPricing; }
            set
            {
                if (excludeFromSpecialPricing == value)
                {
                    return;
                }

                excludeFromSpecialPricing = value;
                OnPropertyChanged("ExcludeFromSpecialPricing");
            }
        }

        bool? excludeFromEventPricing = false;
        [Category("Pricing"), Display(Name = "Exclude From Event Pricing", Description = "If checked, the item price will not be adjusted when event pricing is in effect.")]
        public bool? ExcludeFromEventPricing
        {
            get { return excludeFromEventPricing; }
            set
            {
                if (excludeFromEventPricing == value)
                {
                    return;
                }

                excludeFromEventPricing = value;
                OnPropertyChanged("ExcludeFromEventPricing");
            }
        }

        bool? excludeFromDiscounts = false;
        [Category("Pricing"), Display(Name = "Exclude From Discounts", Description = "If checked, item will be ignored when calculating discounts, even when the item has a discount assigned.")]
        public bool? ExcludeFromDiscounts
        {
            get { return excludeFromDiscounts; }
            set
            {
                if (excludeFromDiscounts == value)
                {
                    return;
                }

                excludeFromDiscounts = value;
                OnPropertyChanged("ExcludeFromDiscounts");
            }
        }

        bool? excludeFromCombos = false;
        [Category("Pricing"), Display(Name = "Exclude From Combos", Description = "If checked, item will be ignored when calculating combo pricing, even when the item has a combo definition that is in effect. For example, a combo that includes all items from the Pizza category can exclude specific pizzas from being included when applying the combo discount")]
        public bool? ExcludeFromCombos
        {
            get { return excludeFromCombos; }
            set
            {
                if (excludeFromCombos == value)
                {
                    return;
                }

                excludeFromCombos = value;
                OnPropertyChanged("ExcludeFromCombos");
            }
        }

        /// <summary>
        /// Has no editor attributes; it defaults to 0 and, like the other id references, nothing
        /// here checks that the id exists.
        /// </summary>
        int? orderTypeId = 0;
        public int? OrderTypeId
        {
            get { return orderTypeId; }
            set
            {
                if (orderTypeId == value)
                {
                    return;
                }

                orderTypeId = value;
                OnPropertyChanged("OrderTypeId");
            }
        }

        /// <summary>
        /// This is the only string that defaults to a visible character instead of empty. A new
        /// item carries "-" as its web text, so a check for empty text does not see a fresh item as
        /// blank.
        /// </summary>
        string webDescription = "-";
        [StringLength(255)]
        public string WebDescription
        {
            get { return webDescription; }
            set
            {
                if (webDescription == value)
                {
                    return;
                }

                webDescription = value;
                OnPropertyChanged("WebDescription");
            }
        }

        /// <summary>
        /// Stored as a string of up to 50 characters, not as a number or TimeSpan. Nothing here
        /// parses it or checks that it holds a duration.
        /// </summary>
        string additionalPrepTime = string.Empty;
        [StringLength(50)]
        public string AdditionalPrepTime
        {
            get { return additionalPrepTime; }
            set
            {
                if (additionalPrepTime == value)
                {
                    return;
                }

                additionalPrepTime = value;
                OnPropertyChanged("AdditionalPrepTime");
            }
        }

        /// <summary>
        /// FoodStampable and VerifyAge are plain nullable flags defaulting to false, with no editor
        /// metadata.
        /// </summary>
        bool? foodStampable = false;
        public bool? FoodStampable
        {
            get { return foodStampable; }
            set
            {
                if (foodStampable == value)
                {
                    return;
                }

                foodStampable = value;
                OnPropertyChanged("FoodStampable");
            }
        }

        bool? verifyAge = false;
        public bool? VerifyAge
        {
            get { return verifyAge; }
            set
            {
                if (verifyAge == value)
                {
                    return;
                }

                verifyAge = value;
                OnPropertyChanged("VerifyAge");
            }
        }

        /// <summary>
        /// Prep1 to Prep10 start false, but Prep11 and Prep12 have no initializer and start null. A
        /// fresh item therefore shows two different default states across its twelve prep flags.
        /// </summary>
        bool? prep1 = false;
        [Category("Prep Printers")]
        [Display(Description = "Check the box to print this menu item at the selected prep printer")]
        public bool? Prep1
        {
            get { return prep1; }
            set
            {
                if (prep1 == value)
                {
                    return;
                }

                prep1 = value;
                OnPropertyChanged("Prep1");
            }
        }

        bool? prep2 = false;
        [Category("Prep Printers")]
        [Display(Description = "Check the box to print this menu item at the selected prep printer")]
        public bool? Prep2
        {
            get { return prep2; }
            set
            {
                if (prep2 == value)
                {
                    return;
                }

                prep2 = value;
                OnPropertyChanged("Prep2");
            }
        }

        bool? prep3 = false;
        [Category("Prep Printers")]
        [Display(Description = "Check the box to print this menu item at the selected prep printer")]
        public bool? Prep3
        {
            get { return prep3; }
            set
            {
                if (prep3 == value)
                {
                    return;
                }

                prep3 = value;
                OnPropertyChanged("Prep3");
            }
        }

        bool? prep4 = false;
        [Category("Prep Printers")]
        [Display(Description = "Check the box to print this menu item at the selected prep printer")]
        public bool? Prep4
        {
            get { return prep4; }
            set
            {
                if (prep4 == value)
                {
                    return;
                }

                prep4 = value;
                OnPropertyChanged("Prep4");
            }
        }

        bool? prep5 = false;
        [Category("Prep Printers")]
        [Display(Description = "Check the box to print this menu item at the selected prep printer")]
        public bool? Prep5
        {
            get { return prep5; }
            set
            {
                if (prep5 == value)
                {
                    return;
                }

                prep5 = value;
                OnPropertyChanged("Prep5");
            }
        }

        bool? prep6 = false;
        [Category("Prep Printers")]
        [Display(Description = "Check the box to print this menu item at the selected prep printer")]
        public bool? Prep6
        {
            get { return prep6; }
            set
            {
                if (prep6 == value)
                {
                    return;
                }

                prep6 = value;
                OnPropertyChanged("Prep6");
            }
        }

        bool? prep7 = false;
        [Category("Prep Printers")]
        [Display(Description = "Check the box to print this menu item at the selected prep printer")]
        public bool? Prep7
        {
            get { return prep7; }
            set
            {
                if (prep7 == value)
                {
                    return;
                }

                prep7 = value;
                OnPropertyChanged("Prep7");
            }
        }

        bool? prep8 = false;
        [Category("Prep Printers")]
        [Display(Description = "Check the box to print this menu item at the selected prep printer")]
        public bool? Prep8
        {
            get { return prep8; }
            set
            {
                if (prep8 == value)
                {
                    return;
                }

                prep8 = value;
                OnPropertyChanged("Prep8");
            }
        }

        bool? prep9 = false;
        [Category("Prep Printers")]
        [Display(Description = "Check the box to print this menu item at the selected prep printer")]
        public bool? Prep9
        {
            get { return prep9; }
            set
            {
                if (prep9 == value)
                {
                    return;
                }

                prep9 = value;
                OnPropertyChanged("Prep9");
            }
        }

        bool? prep10 = false;
        [Category("Prep Printers")]
        [Display(Description = "Check the box to print this menu item at the selected prep printer")]
        public bool? Prep10
        {
            get { return prep10; }
            set
            {
                if (prep10 == value)
                {
                    return;
                }

                prep10 = value;
                OnPropertyChanged("Prep10");
            }
        }

        /// <summary>
        /// Starts null. A reader that treats only true as enabled gets the same result here as for
        /// Prep1 to Prep10, but a reader that tests == false treats this flag as not matching.
        /// </summary>
        bool? prep11;
        [Category("Prep Printers")]
        [Display(Description = "Check the box to print this menu item at the selected prep printer")]
        public bool? Prep11
        {
            get { return prep11; }
            set
            {
                if (prep11 == value)
                {
                    return;
                }

                prep11 = value;
                OnPropertyChanged("Prep11");
            }
        }

        bool? prep12;
        [Category("Prep Printers")]
        [Display(Description = "Check the box to print this menu item at the selected prep printer")]
        public bool? Prep12
        {
            get { return prep12; }
            set
            {
                if (prep12 == value)
                {
                    return;
                }

                prep12 = value;
                OnPropertyChanged("Prep12");
            }
        }

        /// <summary>
        /// The five label flags are independent and all default to false; the class stores only
        /// whether each slot is checked.
        /// </summary>
        bool? label1 = false;
        [Category("Label Printers")]
        [Display(Description = "Check the box to print this menu item at the selected label printer")]
        public bool? Label1
        {
            get { return label1; }
            set
            {
                if (label1 == value)
                {
                    return;
                }

                label1 = value;
                OnPropertyChanged("Label1");
            }
        }

        bool? label2 = false;
        [Category("Label Printers")]
        [Display(Description = "Check the box to print this menu item at the selected label printer")]
        public bool? Label2
        {
            get { return label2; }
            set
            {
                if (label2 == value)
                {
                    return;
                }

                label2 = value;
                OnPropertyChanged("Label2");
            }
        }

        bool? label3 = false;
        [Category("Label Printers")]
        [Display(Description = "Check the box to print this menu item at the selected label printer")]
        public bool? Label3
        {
            get { return label3; }
            set
            {
                if (label3 == value)
                {
                    return;
                }

                label3 = value;
                OnPropertyChanged("Label3");
            }
        }

        bool? label4 = false;
        [Category("Label Printers")]
        [Display(Description = "Check the box to print this menu item at the selected label printer")]
        public bool? Label4
        {
            get { return label4; }
            set
            {
                if (label4 == value)
                {
                    return;
                }

                label4 = value;
                OnPropertyChanged("Label4");
            }
        }

        bool? label5 = false;
        [Category("Label Printers")]
        [Display(Description = "Check the box to print this menu item at the selected label printer")]
        public bool? Label5
        {
            get { return label5; }
            set
            {
                if (label5 == value)
                {
                    return;
                }

                label5 = value;
                OnPropertyChanged("Label5");
            }
        }


        /// <summary>
        /// DateTime.Now is read once by each field initializer, so a new instance's TimeOn and
        /// TimeOff come from two separate clock reads and can differ by a few ticks. Code that
        /// tests them for equality should not assume a fresh object has them equal. The value is
        /// local time and includes the date part.
        /// </summary>
        DateTime? timeOn = DateTime.Now;
        /// <summary>
        /// The datetime2 column type covers dates back to year 1 at 100-nanosecond precision, so
        /// values such as DateTime.MinValue and full-tick times round-trip. The older SQL Server
        /// datetime type would reject or round them.
        /// </summary>
        [Column(TypeName = "datetime2"), Category("Day/Time Availability"), Display(Name = "Time On", Description = "qqq"), Description("Enable this menu item after the specified time. Set equal to Time Off value if the menu item is always available.")]
public DateTime? TimeOn
        {
            get { return timeOn; }
            set
            {
                if (timeOn == value)
                {
                    return;
                }

                timeOn = value;
                OnPropertyChanged("TimeOn");
            }
        }

        DateTime? timeOff = DateTime.Now;
        [Column(TypeName = "datetime2"), Category("Day/Time Availability"), Display(Name = "Time Off"), Description("Disable this menu item after the specified time. Set equal to Time On value if the menu item is always available.")]
        public DateTime? TimeOff
        {
            get { return timeOff; }
            set
            {
                if (timeOff == value)
                {
                    return;
                }

                timeOff = value;
                OnPropertyChanged("TimeOff");
            }
        }

        /// <summary>
        /// This is a single switch over Day1 to Day7. The setter does not check those flags, so the
        /// restriction can be enabled with every day cleared.
        /// </summary>
        bool? restrictDays = false;
        [Category("Day/Time Availability"), Display(Name = "Restrict Days", Description = "Enable this menu item only on the following selected days of the week")]
        public bool? RestrictDays
        {
            get { return restrictDays; }
            set
            {
                if (restrictDays == value)
                {
                    return;
                }

                restrictDays = value;
                OnPropertyChanged("RestrictDays");
            }
        }

        /// <summary>
        /// Seven separate flags rather than a collection, all defaulting to false. Nothing here
        /// ties a number to a particular weekday or requires any day to be set.
        /// </summary>
        bool? day1 = false;
        [Category("Day/Time Availability"), Display(Description = "Menu item is enabled on the selected weekday. This setting is used only when the Restrict Days setting is enabled.")]
        public bool? Day1
        {
            get { return day1; }
            set
            {
                if (day1 == value)
                {
                    return;
                }

                day1 = value;
                OnPropertyChanged("Day1");
            }
        }

        bool? day2 = false;
        [Category("Day/Time Availability"), Display(Description = "Menu item is enabled on the selected weekday. This setting is used only when the Restrict Days setting is enabled.")]
        public bool? Day2
        {
            get { return day2; }
            set
            {
                if (day2 == value)
                {
                    return;
                }

                day2 = value;
                OnPropertyChanged("Day2");
            }
        }

        bool? day3 = false;
        [Category("Day/Time Availability"), Display(Description = "Menu item is enabled on the selected weekday. This setting is used only when the Restrict Days setting is enabled.")]
        public bool? Day3
        {
            get { return day3; }
            set
            {
                if (day3 == value)
                {
                    return;
                }

                day3 = value;
                OnPropertyChanged("Day3");
            }
        }

        bool? day4 = false;
        [Category("Day/Time Availability"), Display(Description = "Menu item is enabled on the selected weekday. This setting is used only when the Restrict Days setting is enabled.")]
        public bool? Day4
        {

            get { return day4; }
            set
            {
                if (day4 == value)
                {
                    return;
                }

                day4 = value;
                OnPropertyChanged("Day4");
            }
        }

        bool? day5 = false;
        [Category("Day/Time Availability"), Display(Description = "Menu item is enabled on the selected weekday. This setting is used only when the Restrict Days setting is enabled.")]
        public bool? Day5
        {
            get { return day5; }
            set
            {
                if (day5 == value)
                {
                    return;
                }

                day5 = value;
                OnPropertyChanged("Day5");
            }
        }

        bool? day6 = false;
        [Category("Day/Time Availability"), Display(Description = "Menu item is enabled on the selected weekday. This setting is used only when the Restrict Days setting is enabled.")]
        public bool? Day6
        {
            get { return day6; }
            set
            {
                if (day6 == value)
                {
                    return;
                }

                day6 = value;
                OnPropertyChanged("Day6");
            }
        }

        bool? day7 = false;
        [Category("Day/Time Availability"), Display(Description = "Menu item is enabled on the selected weekday. This setting is used only when the Restrict Days setting is enabled.")]
        public bool? Day7
        {
            get { return day7; }
            set
            {
                if (day7 == value)
                {
                    return;
                }

                day7 = value;
                OnPropertyChanged("Day7");
            }
        }

        /// <summary>
        /// The Key attribute makes this the primary key. It has no initializer, so new instances
        /// start at 0. ReadOnly(true) is only a component-model hint for editors: the setter still
        /// accepts writes and notifies like every other property.
        /// </summary>
        int regularItemId;
        [System.ComponentModel.DataAnnotations.Key, ReadOnly(true), Category("Reporting"), Display(Name = "Id"), Description("Read-only unique identifier used for custom sql queries and reports")]
        public int RegularItemId
        {
            get { return regularItemId; }
            set
            {
                if (regularItemId == value)
                {
                    return;
                }

                regularItemId = value;
                OnPropertyChanged("RegularItemId");
            }
        }

        /// <summary>
        /// A nullable reference defaulting to 0; no revenue center lookup or check happens in this
        /// class.
        /// </summary>
        int? revenueCenterId = 0;
        [Category("Reporting"), Display(Name = "Revenue Center", Description = "Select the revenue center. The revenue center on used for various reports to summarize sales by revenue center.")]
        public int? RevenueCenterId
        {
            get { return revenueCenterId; }
            set
            {
                if (revenueCenterId == value)
                {
                    return;
                }

                revenueCenterId = value;
                OnPropertyChanged("RevenueCenterId");
            }
        }

        /// <summary>
        /// StringLength(32) matches the length in the description. The setter accepts longer
        /// values, which only a validator catches.
        /// </summary>
        string eRPID = string.Empty;
        [StringLength(32)]
        [Category("Reporting"), Display(Name = "ERP ID"), Description("32-character field that can be used for ERP or custom business interfaces")]
        public string ERPID
        {
            get { return eRPID; }
            set
            {
                if (eRPID == value)
                {
                    return;
                }

                eRPID = value;
                OnPropertyChanged("ERPID");
            }
        }

        /// <summary>
        /// The image and loyalty fields from here on are nullable ints defaulting to 0, with no
        /// editor attributes and no range checks. Negative point values are accepted.
        /// </summary>
        int? buttonImageId = 0;
        public int? ButtonImageId
        {
            get { return buttonImageId; }
            set
            {
                if (buttonImageId == value)
                {
                    return;
                }

                buttonImageId = value;
                OnPropertyChanged("ButtonImageId");
            }
        }

        int? recipeImageId = 0;
        public int? RecipeImageId
        {
            get { return recipeImageId; }
            set
            {
                if (recipeImageId == value)
                {
                    return;
                }

                recipeImageId = value;
                OnPropertyChanged("RecipeImageId");
            }
        }

        int? loyaltyPointValue = 0;
        public int? LoyaltyPointValue
        {
            get { return loyaltyPointValue; }
            set
            {
                if (loyaltyPointValue == value)
                {
                    return;
                }

                loyaltyPointValue = value;
                OnPropertyChanged("LoyaltyPointValue");
            }
        }

        int? loyaltyPointRedemption = 0;
        public int? LoyaltyPointRedemption
        {
            get { return loyaltyPointRedemption; }
            set
            {
                if (loyaltyPointRedemption == value)
                {
                    return;
                }

                loyaltyPointRedemption = value;
                OnPropertyChanged("LoyaltyPointRedemption");
            }
        }

        int? webImageId = 0;
        public int? WebImageId
        {
            get { return webImageId; }
            set
            {
                if (webImageId == value)
                {
                    return;
                }

                webImageId = value;
                OnPropertyChanged("WebImageId");
            }
        }

        /// <summary>
        /// The field drops the dn prefix that the property carries, but the event string uses the
        /// property name dnButtonBackground, which is what bindings see. The defaults are named
        /// colors: a DarkSlateGray background with White text and path fill.
        /// </summary>
        string buttonBackground = "DarkSlateGray";
        [StringLength(50)]
        public string dnButtonBackground
        {
            get { return buttonBackground; }
            set
            {
                if (buttonBackground == value)
                {
                    return;
                }

                buttonBackground = value;
                OnPropertyChanged("dnButtonBackground");
            }
        }

        string buttonImagePathFill = "White";
        [StringLength(50)]
        public string dnButtonImagePathFill
        {
            get { return buttonImagePathFill; }
            set
            {
                if (buttonImagePathFill == value)
                {
                    return;
                }

                buttonImagePathFill = value;
                OnPropertyChanged("dnButtonImagePathFill");
            }
        }

        string buttonForeground = "White";
        [StringLength(50)]
        public string dnButtonForeground
        {
            get { return buttonForeground; }
            set
            {
                if (buttonForeground == value)
                {
                    return;
                }

                buttonForeground = value;
                OnPropertyChanged("dnButtonForeground");
            }
        }

        /// <summary>
        /// The dn image settings are unconstrained nullable ints defaulting to 0, like the image
        /// ids above.
        /// </summary>
        int? imageType = 0;
        public int? dnImageType
        {
            get { return imageType; }
            set
            {
                if (imageType == value)
                {
                    return;
                }

                imageType = value;
                OnPropertyChanged("dnImageType");
            }
        }

        int? imagePathId = 0;
        public int? dnImagePathId
        {
            get { return imagePathId; }
            set
            {
                if (imagePathId == value)
                {
                    return;
                }

                imagePathId = value;
                OnPropertyChanged("dnImagePathId");
            }
        }

        /// <summary>
        /// Defaults to 0 and accepts any int, negatives included; the setter does no clamping.
        /// </summary>
        int? modifierGroupsVisibleRows = 0;
        public int? ModifierGroupsVisibleRows
        {
            get { return modifierGroupsVisibleRows; }
            set
            {
                if (modifierGroupsVisibleRows == value)
                {
                    return;
                }

                modifierGroupsVisibleRows = value;
                OnPropertyChanged("ModifierGroupsVisibleRows");
            }
        }

        /// <summary>
        /// Kept separately from Price. Neither setter copies into the other, so changing Price
        /// leaves WebPrice as it was.
        /// </summary>
        double? webPrice = 0;
        public double? WebPrice
        {
            get { return webPrice; }
            set
            {
                if (webPrice == value)
                {
                    return;
                }

                webPrice = value;
                OnPropertyChanged("WebPrice");
            }
        }

        /// <summary>
        /// For byte[], == compares references, not contents. Assigning a new array with identical
        /// bytes still notifies, and editing bytes inside the current array raises nothing because
        /// the setter never runs. WebImage below behaves the same way.
        /// </summary>
        byte[] bitmapImage;
        public byte[] BitmapImage
        {
            get { return bitmapImage; }
            set
            {
                if (bitmapImage == value)
                {
                    return;
                }

                bitmapImage = value;
                OnPropertyChanged("BitmapImage");
            }
        }

        /// <summary>
        /// Starts null, unlike most strings here, which start empty. Readers must handle both null
        /// and "" as no vector image.
        /// </summary>
        string vectorImage;
        public string VectorImage
        {
            get { return vectorImage; }
            set
            {
                if (vectorImage == value)
                {
                    return;
                }

                vectorImage = value;
                OnPropertyChanged("VectorImage");
            }
        }

        byte[] webImage;
        public byte[] WebImage
        {
            get { return webImage; }
            set
            {
                if (webImage == value)
                {
                    return;
                }

                webImage = value;
                OnPropertyChanged("WebImage");
            }
        }

        /// <summary>
        /// Each construction calls Guid.NewGuid, so every new instance carries its own random
        /// identifier before it is ever saved. Guid is a value type, so == here compares the
        /// 128-bit values.
        /// </summary>
        Guid rowGuid = Guid.NewGuid();
        public Guid RowGuid
        {
            get { return rowGuid; }
            set
            {
                if (rowGuid == value)
                {
                    return;
                }

                rowGuid = value;
                OnPropertyChanged("RowGuid");
            }
        }

        /// <summary>
        /// A nullable flag defaulting to false. The class itself never sets it; only a caller
        /// assigning it changes the value.
        /// </summary>
        bool? isSynced = false;
        public bool? IsSynced
        {
            get { return isSynced; }
            set
            {
                if (isSynced == value)
                {
                    return;
                }

                isSynced = value;
                OnPropertyChanged("IsSynced");
            }
        }

        /// <summary>
        /// NotMapped keeps this off the table, but without IgnoreDataMember it still travels when
        /// the object is serialized. Nothing in this class derives it from Price; whoever formats
        /// the price must assign it.
        /// </summary>
        string priceDisplay = string.Empty;
        [NotMapped]
        public string PriceDisplay
        {
            get { return priceDisplay; }
            set
            {
                if (priceDisplay == value)
                {
                    return;
                }

                priceDisplay = value;
                OnPropertyChanged("PriceDisplay");
            }
        }

        /// <summary>
        /// Same pattern as PriceDisplay: display text held beside the item, not stored, and not
        /// computed here from RemainingQuantity or anything else.
        /// </summary>
        string quantityInStockDisplay = string.Empty;
        [NotMapped]
        public string QuantityInStockDisplay
        {
            get { return quantityInStockDisplay; }
            set
            {
                if (quantityInStockDisplay == value)
                {
                    return;
                }

                quantityInStockDisplay = value;
                OnPropertyChanged("QuantityInStockDisplay");
            }
        }

        string itemDescription = string.Empty;
        [StringLength(255)]
        public string ItemDescription
        {
            get { return itemDescription; }
            set
            {
                if (itemDescription == value)
                {
                    return;
                }

                itemDescription = value;
                OnPropertyChanged("ItemDescription");
            }
        }

        /// <summary>
        /// Neither stored nor serialized, and not kept in step with TimeOn by this class. Setting
        /// TimeOn leaves this at its prior value, TimeSpan.Zero by default, so any code relying on
        /// it has to fill it in itself.
        /// </summary>
        TimeSpan timeSpanOn;
        [NotMapped, IgnoreDataMember]
        public TimeSpan TimeSpanOn
        {
            get { return timeSpanOn; }
            set
            {
                if (timeSpanOn == value)
                {
                    return;
                }

                timeSpanOn = value;
                OnPropertyChanged("TimeSpanOn");
            }
        }

        TimeSpan timeSpanOff;
        [NotMapped, IgnoreDataMember]
        public TimeSpan TimeSpanOff
        {
            get { return timeSpanOff; }
            set
            {
                if (timeSpanOff == value)
                {
                    return;
                }

                timeSpanOff = value;
                OnPropertyChanged("TimeSpanOff");
            }
        }

        /// <summary>
        /// Starts null and is not stored; no member here fills it from dnImagePathId or
        /// VectorImage.
        /// </summary>
        string buttonPathData;
        [NotMapped]
        public string ButtonPathData
        {
            get { return buttonPathData; }
            set
            {
                if (buttonPathData == value)
                {
                    return;
                }

                buttonPathData = value;
                OnPropertyChanged("ButtonPathData");
            }
        }

        /// <summary>
        /// These two hold strings apart from dnButtonBackground and dnButtonForeground. This class
        /// never copies between them, so they stay null until assigned.
        /// </summary>
        string originaldnButtonBackground;
        [NotMapped]
        public string OriginaldnButtonBackground
        {
            get { return originaldnButtonBackground; }
            set
            {
                if (originaldnButtonBackground == value)
                {
                    return;
                }

                originaldnButtonBackground = value;
                OnPropertyChanged("OriginaldnButtonBackground");
            }
        }

        string originaldnButtonForeground;
        [NotMapped]
        public string OriginaldnButtonForeground
        {
            get { return originaldnButtonForeground; }
            set
            {
                if (originaldnButtonForeground == value)
                {
                    return;
                }

                originaldnButtonForeground = value;
                OnPropertyChanged("OriginaldnButtonForeground");
            }
        }

        /// <summary>
        /// A plain bool, unlike the stored flags, so it can never be null and starts false on every
        /// instance.
        /// </summary>
        bool takeoutNonTaxable = false;
        [NotMapped]
        public bool TakeoutNonTaxable
        {
            get { return takeoutNonTaxable; }
            set
            {
                if (takeoutNonTaxable == value)
                {
                    return;
                }

                takeoutNonTaxable = value;
                OnPropertyChanged("TakeoutNonTaxable");
            }
        }

        string retailDescription;
        [NotMapped]
        public string RetailDescription
        {
            get { return retailDescription; }
            set
            {
                if (retailDescription == value)
                {
                    return;
                }

                retailDescription = value;
                OnPropertyChanged("RetailDescription");
            }
        }

        /// <summary>
        /// Not stored. MenuCategoryId is the persisted link, and changing it does not refresh this
        /// name or raise a notification for it.
        /// </summary>
        string menuCategoryName;
        [NotMapped]
        public string MenuCategoryName
        {
            get { return menuCategoryName; }
            set
            {
                if (menuCategoryName == value)
                {
                    return;
                }

                menuCategoryName = value;
                OnPropertyChanged("MenuCategoryName");
            }
        }

        /// <summary>
        /// Replacing the list notifies, but adding or removing entries does not, because List
        /// raises no events and the setter is not involved. IgnoreDataMember also leaves the recipe
        /// out of data-contract serialization.
        /// </summary>
        List<InventoryItemAssignment> recipe = new List<InventoryItemAssignment> { };
        [NotMapped, IgnoreDataMember]
        public List<InventoryItemAssignment> Recipe
        {
            get { return recipe; }
            set
            {
                if (recipe == value)
                {
                    return;
                }

                recipe = value;
                OnPropertyChanged("Recipe");
            }
        }

        /// <summary>
        /// StoreId and MerchantId are runtime strings that start null and are not written to the
        /// table.
        /// </summary>
        string storeId;
        [NotMapped]
        public string StoreId
        {
            get { return storeId; }
            set
            {
                if (storeId == value)
                {
                    return;
                }

                storeId = value;
                OnPropertyChanged("StoreId");
            }
        }

        string merchantId;
        [NotMapped]
        public string MerchantId
        {
            get { return merchantId; }
            set
            {
                if (merchantId == value)
                {
                    return;
                }

                merchantId = value;
                OnPropertyChanged("MerchantId");
            }
        }

        /// <summary>
        /// The ObservableCollection raises its own CollectionChanged when groups are added or
        /// removed, which views can observe directly. PropertyChanged for ModifierGroups fires only
        /// when the whole collection reference is replaced.
        /// </summary>
        System.Collections.ObjectModel.ObservableCollection<OptionalGroup> modifierGroups = new System.Collections.ObjectModel.ObservableCollection<OptionalGroup>();
        [NotMapped]
        public System.Collections.ObjectModel.ObservableCollection<OptionalGroup> ModifierGroups
        {
            get { return modifierGroups; }
            set
            {
                if (modifierGroups == value)
                {
                    return;
                }

                modifierGroups = value;
                OnPropertyChanged("ModifierGroups");
            }
        }

        /// <summary>
        /// A non-nullable int starting at 0. The setter accepts negatives and does not tie the
        /// value to any stored quantity.
        /// </summary>
        int remainingQuantity = 0;
        [NotMapped]
        public int RemainingQuantity
        {
            get { return remainingQuantity; }
            set
            {
                if (remainingQuantity == value)
                {
                    return;
                }

                remainingQuantity = value;
                OnPropertyChanged("RemainingQuantity");
            }
        }

        #region INotifyPropertyChanged
        /// <summary>
        /// Protected virtual, so a subclass can intercept every notification. The null-conditional
        /// call reads the delegate once; with no subscribers it does nothing, and a subscriber
        /// removed on another thread cannot cause a null dereference. Handlers run synchronously
        /// inside the calling setter, and an exception from one propagates out of that setter after
        /// the field has already changed.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(PropertyName));
        }

        /// <summary>
        /// Within this class it is raised only through OnPropertyChanged, and each raise names one
        /// specific property, never an empty or null name.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
        #endregion
    }
}
