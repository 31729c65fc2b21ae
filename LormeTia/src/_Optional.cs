/*
 * Holds one row of the Optionals table as a bindable object. Each property keeps its value in a
 * private backing field and calls ObservableObject's OnPropertyChanged only when an assignment
 * actually changes that value. The constructor fills most mapped columns with defaults and gives
 * each new instance its own RowGuid, with IsSynced set to false. Properties marked NotMapped are
 * left out of the table mapping, so they live only on the instance. The DataAnnotations and
 * ComponentModel attributes carry the key, a required field, length limits, and category and
 * display labels for any code that reads them.
 */
using CommunityToolkit.Mvvm.ComponentModel;
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;


namespace LormeTia
{
    /// <summary>
    /// Maps the class to the Optionals table. Deriving from ObservableObject supplies the
    /// OnPropertyChanged that every setter below calls.
    /// </summary>
    [Table("Optionals")]
    public class _Optional : ObservableObject
    {
        /// <summary>
        /// Assigns defaults through the public setters rather than the fields, so each assignment
        /// that differs from the field's starting null or zero raises PropertyChanged. No handler
        /// can be attached yet, so these notifications reach nobody. Members not set here keep
        /// language defaults: OptionalId is 0, IsSelected is false, and StoreId, MerchantId,
        /// BitmapImage, VectorImage and most display strings are null. QuantityInStockDisplay
        /// already holds an empty string, because its field initializer runs before this body.
        /// </summary>
        public _Optional()
        {
            //Default Constructor

            OptionalGroupId = 0;
            // Text columns start as empty strings rather than null, but the setters still accept a
            // later null.
            OptionalName = string.Empty;
            Language2 = string.Empty;
            PrepText = string.Empty;
            PrepTextLanguage2 = string.Empty;
            // Stored as plain integers; nothing in this class checks either one against a range.
            Visibility = 2;
            OptionalType = 0;
            ButtonPosition = 1;
            StoreOnly = false;
            WebOnly = false;
            // The regular price and all five level prices start at 0 rather than null, so a new
            // row has a defined value in every price column.
            Price = 0;
            PriceLevel1 = 0;
            PriceLevel2 = 0;
            PriceLevel3 = 0;
            PriceLevel4 = 0;
            PriceLevel5 = 0;
            ButtonImageId = 0;
            RecipeImageId = 0;
            // Button colours are kept as colour-name strings: a DarkSlateGray background with
            // white foreground and image fill. Nothing in this class parses them; the only limit
            // is the 50-character StringLength on each property.
            dnButtonBackground = "DarkSlateGray";
            dnButtonImagePathFill = "White";
            dnButtonForeground = "White";
            dnImageType = 0;
            dnImagePathId = 0;
            ERPID = string.Empty;
            RevenueCenterId = 0;
            // Each new instance gets its own RowGuid, so it has an identifier from construction
            // onward while OptionalId stays 0 until something assigns it. IsSynced starts at
            // false, not null.
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        /// <summary>
        /// The nullable fields let a column hold null. The setters treat null as different from 0
        /// or false, so changing 0 to null raises a notification.
        /// </summary>
        private int? _OptionalGroupId;
        private string _OptionalName;
        private string _Language2;
        private string _PrepText;
        private string _PrepTextLanguage2;
        private int? _Visibility;
        private int? _ButtonPosition;
        private double? _Price;
        private double? _PriceLevel1;
        private double? _PriceLevel2;
        private double? _PriceLevel3;
        private double? _PriceLevel4;
        private double? _PriceLevel5;
        private int _OptionalId;
        private int? _RevenueCenterId;
        private string _ERPID;
        private int? _OptionalType;
        private bool? _StoreOnly;
        private bool? _WebOnly;
        private int? ButtonImageId_;
        private int? RecipeImageId_;
        private string dnButtonBackground_;
        private string dnButtonImagePathFill_;
        private string dnButtonForeground_;
        private int? dnImageType_;
        private int? dnImagePathId_;
        /// <summary>
        /// A reference-typed array. The BitmapImage setter compares references, so assigning a new
        /// array with the same bytes still notifies, while editing this array in place raises
        /// nothing.
        /// </summary>
        private byte[] BitmapImage_;
        private string VectorImage_;
        private Guid _RowGuid;
        private bool? _IsSynced;
        private string OriginaldnButtonBackground_;
        private string OriginaldnButtonForeground_;
        private string ButtonPathData_;
        private string _ItemName;
        private string _OptionalGroupName;
        private string _PriceDisplay;
        /// <summary>
        /// The only backing field with an initializer, so QuantityInStockDisplay is an empty string
        /// rather than null on every instance.
        /// </summary>
        private string _QuantityInStockDisplay = string.Empty;
        private string _StoreId;
        private string _MerchantId;
        private bool _IsSelected;




        /// <summary>
        /// Assigning the same Guid again raises no notification, because the setter compares before
        /// storing.
        /// </summary>
        public Guid RowGuid
        {
            get { return _RowGuid; }
            set
            {
                // The same pattern as every setter in this class: compare, store, then notify.
                // Bindings refresh only on a real change, and repeated equal assignments are
                // silent.
                if (_RowGuid != value)
                {
                    _RowGuid = value;
                    OnPropertyChanged(nameof(RowGuid));
                }
            }
        }

        /// <summary>
        /// Three states: null, false and true are distinct values here, and any move between them
        /// notifies.
        /// </summary>
        public bool? IsSynced
        {
            get { return _IsSynced; }
            set
            {
                if (_IsSynced != value)
                {
                    _IsSynced = value;
                    OnPropertyChanged(nameof(IsSynced));
                }
            }
        }

        /// <summary>
        /// Unlike MerchantId below, this property has no NotMapped attribute, so it is part of the
        /// table mapping. The constructor does not set it, so it starts null.
        /// </summary>
        public string StoreId
        {
            get { return _StoreId; }
            set
            {
                if (_StoreId != value)
                {
                    _StoreId = value;
                    OnPropertyChanged(nameof(StoreId));
                }
            }
        }

        /// <summary>
        /// Excluded from the table mapping, so a value set here exists only on this instance.
        /// </summary>
        [NotMapped]
        public string MerchantId
        {
            get { return _MerchantId; }
            set
            {
                if (_MerchantId != value)
                {
                    _MerchantId = value;
                    OnPropertyChanged(nameof(MerchantId));
                }
            }
        }




        #region Helper Properties
        /// <summary>
        /// In-memory selection flag, not stored with the row. It starts false and notifies on
        /// change, so a bound view can follow it.
        /// </summary>
        [NotMapped]
        public bool IsSelected
        {
            get { return _IsSelected; }
            set
            {
                if (_IsSelected != value)
                {
                    _IsSelected = value;
                    OnPropertyChanged(nameof(IsSelected));
                }
            }
        }
        #endregion


        /// <summary>
        /// Starts at 0 from the constructor. The class does not check that a group with this id
        /// exists.
        /// </summary>
        public int? OptionalGroupId
        {
            get { return _OptionalGroupId; }
            set
            {
                if (_OptionalGroupId != value)
                {
                    _OptionalGroupId = value;
                    OnPropertyChanged(nameof(OptionalGroupId));
                }
            }
        }

        /// <summary>
        /// Required and StringLength(50) take effect only in code that validates these attributes.
        /// The setter itself accepts any string, including an empty one or one longer than 50
        /// characters.
        /// </summary>
        [Required]
        [Category("General Settings")]
        [StringLength(50)]
        [Display(Name = "Item Name", Description = "Enter a brief description that appears on the order entry screen button and customer receipt")]
        public string OptionalName
        {
            get { return _OptionalName; }
            set
            {
                if (_OptionalName != value)
                {
                    _OptionalName = value;
                    OnPropertyChanged(nameof(OptionalName));
                }
            }
        }

        [Category("General Settings")]
        [StringLength(50)]
        [Display(Name = "Item Name (Language 2)", Description = "To print the item name in 2 languages on the customer receipt, enter the translated item name")]
        public string Language2
        {
            get { return _Language2; }
            set
            {
                if (_Language2 != value)
                {
                    _Language2 = value;
                    OnPropertyChanged(nameof(Language2));
                }
            }
        }

        /// <summary>
        /// Kept separately from OptionalName, so prep text and button text can differ; both start
        /// empty.
        /// </summary>
        [Category("General Settings")]
        [StringLength(50)]
        [Display(Name = "Prep Text", Description = "Enter the text that eppears on the prep ticket and remote display")]
        public string PrepText
        {
            get { return _PrepText; }
            set
            {
                if (_PrepText != value)
                {
                    _PrepText = value;
                    OnPropertyChanged(nameof(PrepText));
                }
            }
        }

        [Category("General Settings")]
        [StringLength(50)]
        [Display(Name = "Prep Text (Language 2)", Description = "Enter the translated text that eppears on the prep ticket and remote display")]
        public string PrepTextLanguage2
        {
            get { return _PrepTextLanguage2; }
            set
            {
                if (_PrepTextLanguage2 != value)
                {
                    _PrepTextLanguage2 = value;
                    OnPropertyChanged(nameof(PrepTextLanguage2));
                }
            }
        }

        /// <summary>
        /// A nullable integer with no range check. The Display description names three button
        /// states, but this class does not define which number means which state.
        /// </summary>
        [Category("General Settings")]
        [Display(Name = "Visibility", Description = "Select the button visibility On the order entry screen. The button can be visible, hidden, or act as a spacer to separate the surrounding buttons")]
        public int? Visibility
        {
            get { return _Visibility; }
            set
            {
                if (_Visibility != value)
                {
                    _Visibility = value;
                    OnPropertyChanged(nameof(Visibility));
                }
            }
        }

        /// <summary>
        /// Stored as given; nothing here prevents two rows from sharing a position or leaves gaps
        /// between positions.
        /// </summary>
        [Category("General Settings")]
        [Display(Name = "Button Position", Description = "This value determines the order in which the order type will appear on the main screen. This setting does not apply when menu items are ordered alphabetically.")]
        public int? ButtonPosition
        {
            get { return _ButtonPosition; }
            set
            {
                if (_ButtonPosition != value)
                {
                    _ButtonPosition = value;
                    OnPropertyChanged(nameof(ButtonPosition));
                }
            }
        }

        /// <summary>
        /// Because this is a nullable double, null and 0 are different values, and each move
        /// between them notifies. NaN never equals itself, so assigning NaN raises a notification
        /// every time.
        /// </summary>
        [Category("Pricing")]
        [Display(Name = "Regular Price", Description = "Enter the price to charge for this modifier. The price can be adjusted during order entry by selecting modifier levels.")]
        public double? Price
        {
            get { return _Price; }
            set
            {
                if (_Price != value)
                {
                    _Price = value;
                    OnPropertyChanged(nameof(Price));
                }
            }
        }



        /// <summary>
        /// The five level prices are independent of Price and of each other. This class never
        /// derives one from another or chooses among them.
        /// </summary>
        [Category("Pricing")]
        [Display(Name = "Modifier Level 1", Description = "Enter the price to charge for this modifier when this modifier level is selected")]
        public double? PriceLevel1
        {
            get { return _PriceLevel1; }
            set
            {
                if (_PriceLevel1 != value)
                {
                    _PriceLevel1 = value;
                    OnPropertyChanged(nameof(PriceLevel1));
                }
            }
        }

        [Category("Pricing")]
        [Display(Name = "Modifier Level 2", Description = "Enter the price to charge for this modifier when this modifier level is selected")]
        public double? PriceLevel2
        {
            get { return _PriceLevel2; }
            set
            {
                if (_PriceLevel2 != value)
                {
                    _PriceLevel2 = value;
                    OnPropertyChanged(nameof(PriceLevel2));
                }
            }
        }

        [Category("Pricing")]
        [Display(Name = "Modifier Level 3", Description = "Enter the price to charge for this modifier when this modifier level is selected")]
        public double? PriceLevel3
        {
            get { return _PriceLevel3; }
            set
            {
                if (_PriceLevel3 != value)
                {
                    _PriceLevel3 = value;
                    OnPropertyChanged(nameof(PriceLevel3));
                }
            }
        }

        [Category("Pricing")]
        [Display(Name = "Modifier Level 4", Description = "Enter the price to charge for this modifier when this modifier level is selected")]
        public double? PriceLevel4
        {
            get { return _PriceLevel4; }
            set
            {
                if (_PriceLevel4 != value)
                {
                    _PriceLevel4 = value;
                    OnPropertyChanged(nameof(PriceLevel4));
                }
            }
        }

        [Category("Pricing")]
        [Display(Name = "Modifier Level 5", Description = "Enter the price to charge for this modifier when this modifier level is selected")]
        public double? PriceLevel5
        {
            get { return _PriceLevel5; }
            set
            {
                if (_PriceLevel5 != value)
                {
                    _PriceLevel5 = value;
                    OnPropertyChanged(nameof(PriceLevel5));
                }
            }
        }

        /// <summary>
        /// The Key attribute makes this the primary key. ReadOnly(true) only tells property editors
        /// to block editing; the public setter still assigns. The early-return form behaves the
        /// same as the other setters.
        /// </summary>
        [Key]
        [Category("Reporting")]
        [Display(Name = "Id", Description = "Read-only unique identifier used for custom sql queries and reports")]
        [ReadOnly(true)]
        public int OptionalId
        {
            get { return _OptionalId; }
            set
            {
                if (_OptionalId == value)
                    return;

                _OptionalId = value;
                OnPropertyChanged(nameof(OptionalId));
            }
        }

        /// <summary>
        /// Starts at 0 from the constructor. As with the other ids, the referenced record is not
        /// looked up here.
        /// </summary>
        [Category("Reporting")]
        [Display(Name = "Revenue Center", Description = "Select the revenue center. The revenue center on used for various reports to summarize sales by revenue center.")]
        public int? RevenueCenterId
        {
            get { return _RevenueCenterId; }
            set
            {
                if (_RevenueCenterId != value)
                {
                    _RevenueCenterId = value;
                    OnPropertyChanged(nameof(RevenueCenterId));
                }
            }
        }

        /// <summary>
        /// Limited to 32 characters by StringLength, rather than the 50 used for the name fields;
        /// starts empty.
        /// </summary>
        [Category("Reporting")]
        [StringLength(32)]
        [Display(Name = "ERP ID")]
        [Description("32-character field that can be used for ERP or custom business interfaces")]
        public string ERPID
        {
            get { return _ERPID; }
            set
            {
                if (_ERPID != value)
                {
                    _ERPID = value;
                    OnPropertyChanged(nameof(ERPID));
                }
            }
        }
        #region "Non Displayed Data Entities"
        /// <summary>
        /// The properties in this region carry no Category or Display attributes, unlike those
        /// above. OptionalType starts at 0.
        /// </summary>
        public int? OptionalType
        {
            get { return _OptionalType; }
            set
            {
                if (_OptionalType != value)
                {
                    _OptionalType = value;
                    OnPropertyChanged(nameof(OptionalType));
                }
            }
        }

        /// <summary>
        /// StoreOnly and WebOnly are separate nullable flags that both start false. Nothing in this
        /// class stops both from being true at once.
        /// </summary>
        public bool? StoreOnly
        {
            get { return _StoreOnly; }
            set
            {
                if (_StoreOnly != value)
                {
                    _StoreOnly = value;
                    OnPropertyChanged(nameof(StoreOnly));
                }
            }
        }

        public bool? WebOnly
        {
            get { return _WebOnly; }
            set
            {
                if (_WebOnly != value)
                {
                    _WebOnly = value;
                    OnPropertyChanged(nameof(WebOnly));
                }
            }
        }

        /// <summary>
        /// Both image ids start at 0 from the constructor rather than null.
        /// </summary>
        public int? ButtonImageId
        {
            get { return ButtonImageId_; }
            set
            {
                if (ButtonImageId_ != value)
                {
                    ButtonImageId_ = value;
                    OnPropertyChanged(nameof(ButtonImageId));
                }
            }
        }

        public int? RecipeImageId
        {
            get { return RecipeImageId_; }
            set
            {
                if (RecipeImageId_ != value)
                {
                    RecipeImageId_ = value;
                    OnPropertyChanged(nameof(RecipeImageId));
                }
            }
        }

        /// <summary>
        /// The persisted background colour. The NotMapped OriginaldnButtonBackground below is a
        /// separate field, and no code here keeps the two in step.
        /// </summary>
        [StringLength(50)]
        public string dnButtonBackground
        {
            get { return dnButtonBackground_; }
            set
            {
                if (dnButtonBackground_ != value)
                {
                    dnButtonBackground_ = value;
                    OnPropertyChanged(nameof(dnButtonBackground));
                }
            }
        }

        [StringLength(50)]
        public string dnButtonImagePathFill
        {
            get { return dnButtonImagePathFill_; }
            set
            {
                if (dnButtonImagePathFill_ != value)
                {
                    dnButtonImagePathFill_ = value;
                    OnPropertyChanged(nameof(dnButtonImagePathFill));
                }
            }
        }

        [StringLength(50)]
        public string dnButtonForeground
        {
            get { return dnButtonForeground_; }
            set
            {
                if (dnButtonForeground_ != value)
                {
                    dnButtonForeground_ = value;
                    OnPropertyChanged(nameof(dnButtonForeground));
                }
            }
        }

        /// <summary>
        /// Starts at 0. No code in this class uses it to choose between BitmapImage, VectorImage
        /// and dnImagePathId.
        /// </summary>
        public int? dnImageType
        {
            get { return dnImageType_; }
            set
            {
                if (dnImageType_ != value)
                {
                    dnImageType_ = value;
                    OnPropertyChanged(nameof(dnImageType));
                }
            }
        }

        public int? dnImagePathId
        {
            get { return dnImagePathId_; }
            set
            {
                if (dnImagePathId_ != value)
                {
                    dnImagePathId_ = value;
                    OnPropertyChanged(nameof(dnImagePathId));
                }
            }
        }

        public byte[] BitmapImage
        {
            get { return BitmapImage_; }
            set
            {
                if (BitmapImage_ != value)
                {
                    BitmapImage_ = value;
                    OnPropertyChanged(nameof(BitmapImage));
                }
            }
        }

        /// <summary>
        /// VectorImage and BitmapImage are the only mapped image-data columns the constructor
        /// leaves null.
        /// </summary>
        public string VectorImage
        {
            get { return VectorImage_; }
            set
            {
                if (VectorImage_ != value)
                {
                    VectorImage_ = value;
                    OnPropertyChanged(nameof(VectorImage));
                }
            }
        }
        /// <summary>
        /// Not stored with the row. It starts null and changes only when assigned directly, never
        /// because dnButtonBackground changed.
        /// </summary>
        [NotMapped]
        public string OriginaldnButtonBackground
        {
            get { return OriginaldnButtonBackground_; }
            set
            {
                if (OriginaldnButtonBackground_ != value)
                {
                    OriginaldnButtonBackground_ = value;
                    OnPropertyChanged(nameof(OriginaldnButtonBackground));
                }
            }
        }
        /// <summary>
        /// Works the same way as OriginaldnButtonBackground, but alongside dnButtonForeground: in
        /// memory only, starting null, and independent of the persisted colour.
        /// </summary>
        [NotMapped]
        public string OriginaldnButtonForeground
        {
            get { return OriginaldnButtonForeground_; }
            set
            {
                if (OriginaldnButtonForeground_ != value)
                {
                    OriginaldnButtonForeground_ = value;
                    OnPropertyChanged(nameof(OriginaldnButtonForeground));
                }
            }
        }
        /// <summary>
        /// An in-memory string, separate from the persisted dnImagePathId; nothing here loads it
        /// from that id.
        /// </summary>
        [NotMapped]
        public string ButtonPathData
        {
            get { return ButtonPathData_; }
            set
            {
                if (ButtonPathData_ != value)
                {
                    ButtonPathData_ = value;
                    OnPropertyChanged(nameof(ButtonPathData));
                }
            }
        }
        /// <summary>
        /// ItemName and OptionalGroupName are not mapped, so both stay null unless something
        /// assigns them after the row is loaded.
        /// </summary>
        [NotMapped]
        public string ItemName
        {
            get { return _ItemName; }
            set
            {
                if (_ItemName != value)
                {
                    _ItemName = value;
                    OnPropertyChanged(nameof(ItemName));
                }
            }
        }
        [NotMapped]
        public string OptionalGroupName
        {
            get { return _OptionalGroupName; }
            set
            {
                if (_OptionalGroupName != value)
                {
                    _OptionalGroupName = value;
                    OnPropertyChanged(nameof(OptionalGroupName));
                }
            }
        }
        /// <summary>
        /// A text value for display, separate from Price. Setting Price does not update it, so the
        /// two can disagree until PriceDisplay is assigned again.
        /// </summary>
        [NotMapped]
        public string PriceDisplay
        {
            get { return _PriceDisplay; }
            set
            {
                if (_PriceDisplay != value)
                {
                    _PriceDisplay = value;
                    OnPropertyChanged(nameof(PriceDisplay));
                }
            }
        }
        /// <summary>
        /// Not mapped, and starts empty from its field initializer. This class has no stock
        /// quantity column to feed it.
        /// </summary>
        [NotMapped]
        public string QuantityInStockDisplay
        {
            get { return _QuantityInStockDisplay; }
            set
            {
                if (_QuantityInStockDisplay != value)
                {
                    _QuantityInStockDisplay = value;
                    OnPropertyChanged(nameof(QuantityInStockDisplay));
                }
            }
        }
        #endregion
    }

}
