/*
 * Holds one configurable level row as a bindable object. Each property setter compares the
 * incoming value with its backing field and, only when they differ, stores it and raises
 * PropertyChanged through OnPropertyChanged; strings compare ordinally, and nullable and reference
 * values go through object.Equals. Setting ButtonCaption also writes ItemName, so a caption
 * appears under both names. Attributes carry storage and editor metadata: OptionalLevelId is the
 * key, NotMapped properties stay in memory only, and StringLength, Category and Display describe
 * limits and labels without the setters checking them. The constructor fills defaults and gives
 * each instance a fresh RowGuid with IsSynced false.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// Implementing INotifyPropertyChanged lets bound views refresh one property at a time; each
    /// notification carries the property name as a string literal, so renaming a property means
    /// updating the literal in its setter as well.
    /// </summary>
    public class OptionalLevel : INotifyPropertyChanged
    {
        /// <summary>
        /// Starts as empty rather than null, so the constructor's ButtonCaption = string.Empty hits
        /// the equality check and returns early; as a result ItemName stays null after construction
        /// until a different caption is assigned.
        /// </summary>
        private string _buttonCaption = string.Empty;

        /// <summary>
        /// StringLength(50) is validation metadata only: the setter below stores a caption of any
        /// length, so whatever enforces the limit has to read this attribute.
        /// </summary>
        [StringLengthAttribute(50)]
        [Category("General Settings")]
        [Display(Name = "Button Text", Description = "Enter a brief description to appear on the order entry screen button and customer receipts")]
        public string ButtonCaption
        {
            get { return _buttonCaption; }
            set
            {
                // Ordinal comparison: changing "Soup" to "soup" counts as a change and notifies,
                // while null to null or identical text returns without an event.
                if (string.Equals(_buttonCaption, value, StringComparison.Ordinal)) return;
                _buttonCaption = value;
                // Goes through the ItemName setter so the mirrored name follows the caption;
                // ItemName can still be assigned directly afterwards, so the two may differ until
                // the next caption change.
                ItemName = value;
                OnPropertyChanged("ButtonCaption");
                OnPropertyChanged("ItemName");
            }
        }
        /// <summary>
        /// These backing fields have no initializers; any the constructor does not touch start as
        /// null, 0 or false, for example _optionalLevelId stays 0 until a caller assigns it.
        /// </summary>
        private string _language2;
        private string _prepText;
        private string _prepTextLangauge2;
        private double? _quantityMultiplier;
        private int _optionalLevelId;
        private int? _visibility;
        private int? _buttonImageId;
        private int? _recipeImageId;
        private string _dnButtonBackground;
        private string _dnButtonImagePathFill;
        private string _dnButtonForeground;
        private int? _dnImageType;
        private int? _dnImagePathId;
        private byte[] _bitmapImage;
        private string _vectorImage;
        private string _originaldnButtonBackground;
        private string _originaldnButtonForeground;
        private string _buttonPathData;
        private string _itemName;
        private bool _isSelected;
        private string _optionalLevelGuid;
        private Guid _rowGuid;
        private bool? _isSynced;
        private string _priceDisplay;
        /// <summary>
        /// Initialized to empty, unlike _priceDisplay, so QuantityInStockDisplay reads as an empty
        /// string rather than null on a new instance.
        /// </summary>
        private string _quantityInStockDisplay = string.Empty;
        private string _storeId;
        private string _merchantId;

        /// <summary>
        /// Assigns defaults through the public setters; each setter would raise PropertyChanged,
        /// but no handler can be attached while the constructor is still running, so nothing is
        /// observed.
        /// </summary>
        public OptionalLevel()
        {
            ButtonCaption = string.Empty;
            Visibility = 2;
            Language2 = string.Empty;
            PrepText = string.Empty;
            PrepTextLangauge2 = string.Empty;
            ButtonImageId = 0;
            RecipeImageId = 0;
            // Defaults to 0; the setter performs no range check, so null, zero or negative values
            // are all stored as given.
            QuantityMultiplier = 0;
            // Colours are kept as plain strings (named colours here); nothing in this class parses
            // or validates them.
            dnButtonBackground = "DarkSlateGray";
            dnButtonImagePathFill = "White";
            dnButtonForeground = "White";
            dnImageType = 0;
            dnImagePathId = 0;
            // Each new instance gets its own GUID; the public setter lets a caller replace it with
            // an existing value.
            RowGuid = Guid.NewGuid();
            IsSynced = false;


        }

        [StringLengthAttribute(50)]
        [Category("General Settings")]
        [Display(Name = "Id", Description = "")]
        public string Language2
        {
            get { return _language2; }
            set
            {
                if (string.Equals(_language2, value, StringComparison.Ordinal)) return;
                _language2 = value;
                OnPropertyChanged("Language2");
            }
        }
        [StringLengthAttribute(50)]
        [Category("General Settings")]
        [Display(Name = "Prep Text", Description = "Enter the text to appear on prep tickets (text appears as prefix to modifier text). Leave blank to use the button text")]
        public string PrepText
        {
            get { return _prepText; }
            set
            {
                if (string.Equals(_prepText, value, StringComparison.Ordinal)) return;
                _prepText = value;
                OnPropertyChanged("PrepText");
            }
        }
        [StringLengthAttribute(50)]
        public string PrepTextLangauge2
        {
            get { return _prepTextLangauge2; }
            set
            {
                if (string.Equals(_prepTextLangauge2, value, StringComparison.Ordinal)) return;
                _prepTextLangauge2 = value;
                OnPropertyChanged("PrepTextLangauge2");
            }
        }
        [Category("General Settings")]
        [Display(Name = "Quantity Adjustment", Description = "Enter the quantity adjustment. For example, If the modifier level Is ½, Enter .5 so so that the modifier Is properly counted. This value Is also used for inventory adjustment. Note that this value must be greater than zero if there is a price associated with the modifier level.")]
        public double? QuantityMultiplier
        {
            get { return _quantityMultiplier; }
            set
            {
                // object.Equals on the boxed nullable double: null equals null and 0.5 equals 0.5,
                // so reassigning the constructor's default of 0 returns early with no event.
                if (Equals(_quantityMultiplier, value)) return;
                _quantityMultiplier = value;
                OnPropertyChanged("QuantityMultiplier");
            }
        }
        /// <summary>
        /// Primary key identity <br></br> User: Read
        /// </summary>
        [Key]
        [ReadOnly(true)]
        [Category("Reporting")]
        [Display(Name = "Id", Description = "Read-only unique identifier used for custom sql queries and reports")]
        public int OptionalLevelId
        {
            // The Key attribute marks this as the primary key; ReadOnly(true) only affects editors
            // that honour it, while the setter stays public and notifies on change.
            get { return _optionalLevelId; }
            set
            {
                if (_optionalLevelId == value) return;
                _optionalLevelId = value;
                OnPropertyChanged("OptionalLevelId");
            }
        }
        /// <summary>
        /// Nullable, so a null value can be held; the constructor sets it to 2.
        /// </summary>
        public int? Visibility
        {
            get { return _visibility; }
            set
            {
                if (Equals(_visibility, value)) return;
                _visibility = value;
                OnPropertyChanged("Visibility");
            }
        }
        /// <summary>
        /// Image ids default to 0 in the constructor rather than null, though the setter still
        /// accepts null.
        /// </summary>
        public int? ButtonImageId
        {
            get { return _buttonImageId; }
            set
            {
                if (Equals(_buttonImageId, value)) return;
                _buttonImageId = value;
                OnPropertyChanged("ButtonImageId");
            }
        }
        public int? RecipeImageId
        {
            get { return _recipeImageId; }
            set
            {
                if (Equals(_recipeImageId, value)) return;
                _recipeImageId = value;
                OnPropertyChanged("RecipeImageId");
            }
        }
        /// <summary>
        /// The dn-prefixed display settings are mapped strings and ints with no validation;
        /// StringLength(50) here is metadata and is not enforced by the setter.
        /// </summary>
        [StringLengthAttribute(50)]
        public string dnButtonBackground
        {
            get { return _dnButtonBackground; }
            set
            {
                if (string.Equals(_dnButtonBackground, value, StringComparison.Ordinal)) return;
                _dnButtonBackground = value;
                OnPropertyChanged("dnButtonBackground");
            }
        }
        [StringLengthAttribute(50)]
        public string dnButtonImagePathFill
        {
            get { return _dnButtonImagePathFill; }
            set
            {
                if (string.Equals(_dnButtonImagePathFill, value, StringComparison.Ordinal)) return;
                _dnButtonImagePathFill = value;
                OnPropertyChanged("dnButtonImagePathFill");
            }
        }
        [StringLengthAttribute(50)]
        public string dnButtonForeground
        {
            get { return _dnButtonForeground; }
            set
            {
                if (string.Equals(_dnButtonForeground, value, StringComparison.Ordinal)) return;
                _dnButtonForeground = value;
                OnPropertyChanged("dnButtonForeground");
            }
        }
        public int? dnImageType
        {
            get { return _dnImageType; }
            set
            {
                if (Equals(_dnImageType, value)) return;
                _dnImageType = value;
                OnPropertyChanged("dnImageType");
            }
        }
        public int? dnImagePathId
        {
            get { return _dnImagePathId; }
            set
            {
                if (Equals(_dnImagePathId, value)) return;
                _dnImagePathId = value;
                OnPropertyChanged("dnImagePathId");
            }
        }
        public byte[] BitmapImage
        {
            get { return _bitmapImage; }
            set
            {
                // For byte[] object.Equals compares references, so assigning a new array with
                // identical bytes still notifies, while changing the existing array in place
                // raises nothing.
                if (Equals(_bitmapImage, value)) return;
                _bitmapImage = value;
                OnPropertyChanged("BitmapImage");
            }
        }
        /// <summary>
        /// Unlike the other text properties it carries no StringLength attribute, so no length
        /// metadata is attached.
        /// </summary>
        public string VectorImage
        {
            get { return _vectorImage; }
            set
            {
                if (string.Equals(_vectorImage, value, StringComparison.Ordinal)) return;
                _vectorImage = value;
                OnPropertyChanged("VectorImage");
            }
        }
        /// <summary>
        /// NotMapped properties like this one exist only on the in-memory object and are excluded
        /// from database mapping; nothing in this class copies the current colours into them.
        /// </summary>
        [NotMapped]
        public string OriginaldnButtonBackground
        {
            get { return _originaldnButtonBackground; }
            set
            {
                if (string.Equals(_originaldnButtonBackground, value, StringComparison.Ordinal)) return;
                _originaldnButtonBackground = value;
                OnPropertyChanged("OriginaldnButtonBackground");
            }
        }
        [NotMapped]
        public string OriginaldnButtonForeground
        {
            get { return _originaldnButtonForeground; }
            set
            {
                if (string.Equals(_originaldnButtonForeground, value, StringComparison.Ordinal)) return;
                _originaldnButtonForeground = value;
                OnPropertyChanged("OriginaldnButtonForeground");
            }
        }
        [NotMapped]
        public string ButtonPathData
        {
            get { return _buttonPathData; }
            set
            {
                if (string.Equals(_buttonPathData, value, StringComparison.Ordinal)) return;
                _buttonPathData = value;
                OnPropertyChanged("ButtonPathData");
            }
        }
        /// <summary>
        /// Also written by the ButtonCaption setter; NotMapped, so it is not stored with the row.
        /// </summary>
        [NotMapped]
        public string ItemName
        {
            get { return _itemName; }
            set
            {
                if (string.Equals(_itemName, value, StringComparison.Ordinal)) return;
                _itemName = value;
                OnPropertyChanged("ItemName");
            }
        }
        /// <summary>
        /// In-memory selection flag; because of the bool comparison, setting the same value twice
        /// raises only one event.
        /// </summary>
        [NotMapped]
        public bool IsSelected
        {
            get { return _isSelected; }
            set
            {
                if (_isSelected == value) return;
                _isSelected = value;
                OnPropertyChanged("IsSelected");
            }
        }
        [NotMapped]
        public string OptionalLevelGuid
        {
            get { return _optionalLevelGuid; }
            set
            {
                if (string.Equals(_optionalLevelGuid, value, StringComparison.Ordinal)) return;
                _optionalLevelGuid = value;
                OnPropertyChanged("OptionalLevelGuid");
            }
        }
        /// <summary>
        /// Guid equality compares values, so assigning an equal GUID created elsewhere does not
        /// notify.
        /// </summary>
        public Guid RowGuid
        {
            get { return _rowGuid; }
            set
            {
                if (_rowGuid == value) return;
                _rowGuid = value;
                OnPropertyChanged("RowGuid");
            }
        }
        /// <summary>
        /// Three states: the constructor sets false, and null can still arrive through the setter.
        /// </summary>
        public bool? IsSynced
        {
            get { return _isSynced; }
            set
            {
                if (Equals(_isSynced, value)) return;
                _isSynced = value;
                OnPropertyChanged("IsSynced");
            }
        }
        [NotMapped]
        public string PriceDisplay
        {
            get { return _priceDisplay; }
            set
            {
                if (string.Equals(_priceDisplay, value, StringComparison.Ordinal)) return;
                _priceDisplay = value;
                OnPropertyChanged("PriceDisplay");
            }
        }
        [NotMapped]
        public string QuantityInStockDisplay
        {
            get { return _quantityInStockDisplay; }
            set
            {
                if (string.Equals(_quantityInStockDisplay, value, StringComparison.Ordinal)) return;
                _quantityInStockDisplay = value;
                OnPropertyChanged("QuantityInStockDisplay");
            }
        }
        /// <summary>
        /// StoreId is mapped while MerchantId below is NotMapped, so only the store identifier is
        /// stored with the row.
        /// </summary>
        public string StoreId
        {
            get { return _storeId; }
            set
            {
                if (string.Equals(_storeId, value, StringComparison.Ordinal)) return;
                _storeId = value;
                OnPropertyChanged("StoreId");
            }
        }
        [NotMapped]
        public string MerchantId
        {
            get { return _merchantId; }
            set
            {
                if (string.Equals(_merchantId, value, StringComparison.Ordinal)) return;
                _merchantId = value;
                OnPropertyChanged("MerchantId");
            }
        }
        /// <summary>
        /// Raises PropertyChanged synchronously on the calling thread before the setter returns;
        /// with no subscribers the null-conditional invoke does nothing. Derived classes can
        /// override it to add behaviour per property name.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName)
        {            
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(PropertyName));
        }
        /// <summary>
        /// Field-like event; handlers attached here receive every notification that
        /// OnPropertyChanged raises.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
    }
}
