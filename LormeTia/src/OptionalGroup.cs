/*
 * Holds one modifier group's settings together with display state for order entry, and keeps any
 * bound view informed of changes. The constructor sets defaults, a fresh RowGuid and empty child
 * collections. Every property setter compares the incoming value with its backing field and
 * returns early on no change. Otherwise it stores the value and calls NotifyPropertyChanged, which
 * raises PropertyChanged with that property's name. Properties marked [NotMapped] carry
 * runtime-only data such as levels, modifiers and "required" or summary display state, so a mapper
 * that honours that attribute leaves them out of storage.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// Each instance owns its own fields and collections, and nothing static is shared between
    /// groups, so changing one group never raises events on another.
    /// </summary>
    public class OptionalGroup : INotifyPropertyChanged
    {
        /// <summary>
        /// Fields not assigned here start out null: the description, Language2, StoreId, MerchantId
        /// and the required or summary texts and colours. OptionalGroupId starts at 0. These
        /// assignments go through the setters, so a nullable field moving from null to its default
        /// does call NotifyPropertyChanged. No handler can be attached yet, so nothing observes it.
        /// </summary>
        public OptionalGroup()
        {
            Disable = false;
            Exclusive = false;
            OptionalLevel1 = 0;
            OptionalLevel2 = 0;
            OptionalLevel3 = 0;
            OptionalLevel4 = 0;
            OptionalLevel5 = 0;
            Markup = 4;
            OptionalType = 1;
            IngredientsIncluded = 0;
            IngredientsPrefix = "";
            MaximumAllowed = 0d;
            PreventDuplicateModifierLevels = 0d;
            dnBackground = "DarkSlateGray";
            dnForeground = "White";
            Rows = 1;
            Columns = 5;
            // A new Guid per constructed instance gives every fresh group a distinct RowGuid. Code
            // that loads an existing group has to assign the stored value afterwards, and that
            // assignment raises a change notification.
            RowGuid = Guid.NewGuid();
            IsSynced = false;
            // Both collections start empty rather than null, so callers can add levels and
            // modifiers straight away. Item additions are reported by the collection's own
            // CollectionChanged event, not by this class.
            ModifierLevels = new ObservableCollection<OptionalLevel>();
            Modifiers = new ObservableCollection<_Optional>();
        }

        string _optionalGroupDescription;
        /// <summary>
        /// StringLength, Display and Category are metadata only. The setter below accepts a string
        /// of any length, so the 50-character limit holds only where something runs validation
        /// against these attributes.
        /// </summary>
        [StringLength(50)]
        [Display(Name = "Description", Description = "Enter a brief description to appear on the order entry screen")]
        [Category("General Settings")]
        public string OptionalGroupDescription
        {
            get { return _optionalGroupDescription; }
            set
            {
                // The comparison is ordinal and case-sensitive, so "Pizza" to "pizza" counts as a
                // change and notifies. Null and an empty string are also treated as different
                // values.
                if (string.Equals(_optionalGroupDescription, value, StringComparison.Ordinal)) return;
                _optionalGroupDescription = value;
                NotifyPropertyChanged(nameof(OptionalGroupDescription));
            }
        }

        bool? _exclusive;
        [Display(Name = "Exclusive", Description = "Check the box to allow only one modifier to be selected from this group")]
        [Category("General Settings")]
        public bool? Exclusive
        {
            get { return _exclusive; }
            set
            {
                // Comparison of bool? is lifted, so null, false and true are three distinct
                // states. Going from null to false raises a notification.
                if (_exclusive == value) return;
                _exclusive = value;
                NotifyPropertyChanged(nameof(Exclusive));
            }
        }

        int? _ingredientsIncluded;
        /// <summary>
        /// The class only stores this count. Nothing here uses it to decide which modifiers are
        /// charged.
        /// </summary>
        [Display(Name = "Modifiers Included", Description = "The first x number of modifiers are free before charging for additional modifiers. Set to zero to charge for all modifiers.")]
        [Category("General Settings")]
        public int? IngredientsIncluded
        {
            get { return _ingredientsIncluded; }
            set
            {
                if (_ingredientsIncluded == value) return;
                _ingredientsIncluded = value;
                NotifyPropertyChanged(nameof(IngredientsIncluded));
            }
        }

        string _ingredientsPrefix;
        /// <summary>
        /// The 10-character limit is again metadata only; the constructor starts the prefix as an
        /// empty string rather than null.
        /// </summary>
        [StringLength(10)]
        [Display(Name = "Prefix", Description = "When more than one menu item is included as a combo, enter the prefix for this modifier group. For example, when selling 2 pizzas for 1 price, enter P1 to alert the kitchen staff that this modifier group belongs to pizza 1.")]
        [Category("General Settings")]
        public string IngredientsPrefix
        {
            get { return _ingredientsPrefix; }
            set
            {
                if (string.Equals(_ingredientsPrefix, value, StringComparison.Ordinal)) return;
                _ingredientsPrefix = value;
                NotifyPropertyChanged(nameof(IngredientsPrefix));
            }
        }

        double? _maximumAllowed;
        [Display(Name = "Maximum Allowed", Description = "This value determines the total number of modifiers that can be selected. For example, if set to 1, one whole or two half pizza styles in the pizza styles modifier group can be selected. Set to 0 to ignore this value.")]
        [Category("General Settings")]
        public double? MaximumAllowed
        {
            get { return _maximumAllowed; }
            set
            {
                // Nullable.Equals treats two nulls as equal and compares two values with
                // double.Equals. That means assigning NaN over NaN is seen as no change and raises
                // nothing.
                if (Nullable.Equals(_maximumAllowed, value)) return;
                _maximumAllowed = value;
                NotifyPropertyChanged(nameof(MaximumAllowed));
            }
        }

        double? _preventDuplicateModifierLevels;
        /// <summary>
        /// This yes/no setting is held as a double?, and the constructor starts it at 0d. Any
        /// meaning given to other numbers is decided by whatever code reads it.
        /// </summary>
        [Display(Name = "Prevent Duplicate Modifier Levels", Description = "Set this value to Yes to set the modifier levels as exclusive. For example, if the modifier levels for the pizza styles modifier group are TOP and BOTTOM, set to yes to prevent two styles from being selected for TOP.")]
        [Category("General Settings")]
        public double? PreventDuplicateModifierLevels
        {
            get { return _preventDuplicateModifierLevels; }
            set
            {
                if (Nullable.Equals(_preventDuplicateModifierLevels, value)) return;

                _preventDuplicateModifierLevels = value;
                NotifyPropertyChanged(nameof(PreventDuplicateModifierLevels));
            }
        }

        bool? _disable;
        [Display(Name = "Disable", Description = "Check the box to hide this modifier group on the order entry screen")]
        [Category("General Settings")]
        public bool? Disable
        {
            get { return _disable; }
            set
            {
                if (_disable == value) return;

                _disable = value;
                NotifyPropertyChanged(nameof(Disable));
            }
        }

        /// <summary>
        /// Markup starts at 4 in the constructor. This class stores the number but never uses it to
        /// compute a price.
        /// </summary>
        double? _markup;
        [Display(Name = "Inventory Markup", Description = "Enter the value to use when calculating the suggested price on the inventory screen.")]
        [Category("General Settings")]
        public double? Markup
        {
            get { return _markup; }
            set
            {
                if (Nullable.Equals(_markup, value)) return;

                _markup = value;
                NotifyPropertyChanged(nameof(Markup));
            }
        }

        /// <summary>
        /// The five OptionalLevel properties are fixed, independent slots with identical behaviour.
        /// Each one starts at 0 and notifies only under its own name, so changing slot 1 does not
        /// refresh bindings on the other slots.
        /// </summary>
        int? _optionalLevel1;
        [Display(Name = "Modifier Level 1", Description = "Select the modifier level button to appear in position 1")]
        [Category("Modifier Levels")]
        public int? OptionalLevel1
        {
            get { return _optionalLevel1; }
            set
            {
                if (_optionalLevel1 == value) return;

                _optionalLevel1 = value;
                NotifyPropertyChanged(nameof(OptionalLevel1));
            }
        }

        int? _optionalLevel2;
        [Display(Name = "Modifier Level 2", Description = "Select the modifier level button to appear in position 2")]
        [Category("Modifier Levels")]
        public int? OptionalLevel2
        {
            get { return _optionalLevel2; }
            set
            {
                if (_optionalLevel2 == value) return;

                _optionalLevel2 = value;
                NotifyPropertyChanged(nameof(OptionalLevel2));
            }
        }

        int? _optionalLevel3;
        [Display(Name = "Modifier Level 3", Description = "Select the modifier level button to appear in position 3")]
        [Category("Modifier Levels")]
        public int? OptionalLevel3
        {
            get { return _optionalLevel3; }
            set
            {
                if (_optionalLevel3 == value) return;

                _optionalLevel3 = value;
                NotifyPropertyChanged(nameof(OptionalLevel3));
            }
        }

        int? _optionalLevel4;
        [Display(Name = "Modifier Level 4", Description = "Select the modifier level button to appear in position 4")]
        [Category("Modifier Levels")]
        public int? OptionalLevel4
        {
            get { return _optionalLevel4; }
            set
            {
                if (_optionalLevel4 == value) return;

                _optionalLevel4 = value;
                NotifyPropertyChanged(nameof(OptionalLevel4));
            }
        }

        int? _optionalLevel5;
        [Display(Name = "Modifier Level 5", Description = "Select the modifier level button to appear in position 5")]
        [Category("Modifier Levels")]
        public int? OptionalLevel5
        {
            get { return _optionalLevel5; }
            set
            {
                if (_optionalLevel5 == value) return;

                _optionalLevel5 = value;
                NotifyPropertyChanged(nameof(OptionalLevel5));
            }
        }

        /// <summary>
        /// OptionalType starts at 1 in the constructor, unlike the level slots, which start at 0.
        /// </summary>
        int? _optionalType;
        [Display(Name = "Modifier Type", Description = "Select the type of modifier list to use for this modifier group on the web ordering site")]
        [Category("Web Orders")]
        public int? OptionalType
        {
            get { return _optionalType; }
            set
            {
                if (_optionalType == value) return;

                _optionalType = value;
                NotifyPropertyChanged(nameof(OptionalType));
            }
        }

        int _optionalGroupId;
        /// <summary>
        /// Unlike most properties here, this key is a non-nullable int. It stays 0 until assigned,
        /// because the constructor does not set it. ReadOnly(true) only affects tools that read the
        /// attribute; the setter remains public and notifies like the others.
        /// </summary>
        [Key]
        [Display(Name = "Id", Description = "Read-only unique identifier used for custom sql queries and reports")]
        [ReadOnly(true)]
        [Category("Reporting")]
        public int OptionalGroupId
        {
            get { return _optionalGroupId; }
            set
            {
                if (_optionalGroupId == value) return;

                _optionalGroupId = value;
                NotifyPropertyChanged(nameof(OptionalGroupId));
            }
        }

        string _language2;
        /// <summary>
        /// Language2 gets no default, so it stays null until assigned.
        /// </summary>
        [StringLength(50)]
        public string Language2
        {
            get { return _language2; }
            set
            {
                if (string.Equals(_language2, value, StringComparison.Ordinal)) return;

                _language2 = value;
                NotifyPropertyChanged(nameof(Language2));
            }
        }

        /// <summary>
        /// The colours are kept as plain names, starting at "DarkSlateGray" background and "White"
        /// foreground. No check is made that a name is a valid colour.
        /// </summary>
        string _dnBackground;
        [StringLength(50)]
        public string dnBackground
        {
            get { return _dnBackground; }
            set
            {
                if (string.Equals(_dnBackground, value, StringComparison.Ordinal)) return;

                _dnBackground = value;
                NotifyPropertyChanged(nameof(dnBackground));
            }
        }

        string _dnForeground;
        [StringLength(50)]
        public string dnForeground
        {
            get { return _dnForeground; }
            set
            {
                if (string.Equals(_dnForeground, value, StringComparison.Ordinal)) return;

                _dnForeground = value;
                NotifyPropertyChanged(nameof(dnForeground));
            }
        }

        int? _rows;
        /// <summary>
        /// Rows and Columns start at 1 and 5 and are not validated. Zero, negative or null values
        /// are stored and notified like any other value.
        /// </summary>
        public int? Rows
        {
            get { return _rows; }
            set
            {
                if (_rows == value) return;

                _rows = value;
                NotifyPropertyChanged(nameof(Rows));
            }
        }

        int? _columns;
        public int? Columns
        {
            get { return _columns; }
            set
            {
                if (_columns == value) return;

                _columns = value;
                NotifyPropertyChanged(nameof(Columns));
            }
        }

        string _storeId;
        public string StoreId
        {
            get { return _storeId; }
            set
            {
                if (string.Equals(_storeId, value, StringComparison.Ordinal)) return;

                _storeId = value;
                NotifyPropertyChanged(nameof(StoreId));
            }
        }

        Guid _rowGuid;
        public Guid RowGuid
        {
            get { return _rowGuid; }
            set
            {
                // Guid equality compares the full 128-bit value, so reassigning the same Guid
                // raises nothing.
                if (_rowGuid == value) return;

                _rowGuid = value;
                NotifyPropertyChanged(nameof(RowGuid));
            }
        }

        bool? _isSynced;
        public bool? IsSynced
        {
            get { return _isSynced; }
            set
            {
                // IsSynced starts at false, but the lifted comparison still lets it move back to
                // null, which notifies.
                if (_isSynced == value) return;

                _isSynced = value;
                NotifyPropertyChanged(nameof(IsSynced));

            }
        }
        ObservableCollection<OptionalLevel> _modifierLevels;
        [NotMapped]
        public ObservableCollection<OptionalLevel> ModifierLevels
        {
            get { return _modifierLevels; }
            set
            {
                // Static object.Equals falls back to reference equality here. Assigning a
                // different collection instance notifies even if it holds the same items, while
                // reassigning the same instance is ignored.
                if (Equals(_modifierLevels, value)) return;
                _modifierLevels = value;
                NotifyPropertyChanged(nameof(ModifierLevels));
            }
        }

        ObservableCollection<_Optional> _modifiers;
        [NotMapped]
        public ObservableCollection<_Optional> Modifiers
        {
            get { return _modifiers; }
            set
            {
                // Replacing this collection notifies under "Modifiers". Handlers attached to the
                // old collection's CollectionChanged stay on the old instance.
                if (Equals(_modifiers, value)) return;
                _modifiers = value;
                NotifyPropertyChanged(nameof(Modifiers));
            }
        }

        string _merchantId;
        /// <summary>
        /// MerchantId is runtime-only, so it has to be set again after each load.
        /// </summary>
        [NotMapped]
        public string MerchantId
        {
            get { return _merchantId; }
            set
            {
                if (string.Equals(_merchantId, value, StringComparison.Ordinal)) return;
                _merchantId = value;
                NotifyPropertyChanged(nameof(MerchantId));
            }
        }

        string _requiredPickOneText;
        /// <summary>
        /// RequiredPickOneText and the colour strings that follow are [NotMapped] display values.
        /// Nothing in this class fills them, so they remain null until a caller sets them.
        /// </summary>
        [NotMapped]
        public string RequiredPickOneText
        {
            get { return _requiredPickOneText; }
            set
            {
                if (string.Equals(_requiredPickOneText, value, StringComparison.Ordinal)) return;
                _requiredPickOneText = value;
                NotifyPropertyChanged(nameof(RequiredPickOneText));
            }
        }

        string _requiredBackgroundColor;
        [NotMapped]
        public string RequiredBackgroundColor
        {
            get { return _requiredBackgroundColor; }
            set
            {
                if (string.Equals(_requiredBackgroundColor, value, StringComparison.Ordinal)) return;
                _requiredBackgroundColor = value;
                NotifyPropertyChanged(nameof(RequiredBackgroundColor));
            }
        }

        string _requiredTextColor;
        [NotMapped]
        public string RequiredTextColor
        {
            get { return _requiredTextColor; }
            set
            {
                if (string.Equals(_requiredTextColor, value, StringComparison.Ordinal)) return;
                _requiredTextColor = value;
                NotifyPropertyChanged(nameof(RequiredTextColor));
            }
        }

        /// <summary>
        /// Mandatory gets its false default from the field initializer, which runs before the
        /// constructor body. A new group therefore reports false rather than null.
        /// </summary>
        bool? _mandatory = false;
        [NotMapped]
        public bool? Mandatory
        {
            get { return _mandatory; }
            set
            {
                if (_mandatory == value) return;
                _mandatory = value;
                NotifyPropertyChanged(nameof(Mandatory));
            }
        }

        #region INotifyPropertyChanged implementation

        /// <summary>
        /// Handlers are invoked synchronously on whichever thread runs the setter. UI bindings
        /// therefore expect property assignments to happen on their own thread.
        /// </summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        #endregion

        string _selectionSummary;
        /// <summary>
        /// SelectionSummary and the three visibility flags below are runtime-only display state.
        /// The flags are plain bool, so they start false and cannot be null.
        /// </summary>
        [NotMapped]
        public string SelectionSummary
        {
            get { return _selectionSummary; }
            set
            {
                if (string.Equals(_selectionSummary, value, StringComparison.Ordinal)) return;
                _selectionSummary = value;
                NotifyPropertyChanged(nameof(SelectionSummary));
            }
        }

        bool _selectionSummaryVisible;
        [NotMapped]
        public bool SelectionSummaryVisible
        {
            get { return _selectionSummaryVisible; }
            set
            {
                if (_selectionSummaryVisible == value) return;
                _selectionSummaryVisible = value;
                NotifyPropertyChanged(nameof(SelectionSummaryVisible));
            }
        }
        bool _requiredVisible;
        [NotMapped]
        public bool RequiredVisible
        {
            get { return _requiredVisible; }
            set
            {
                if (_requiredVisible == value) return;
                _requiredVisible = value;
                NotifyPropertyChanged(nameof(RequiredVisible));
            }
        }

        bool _pickOneVisible;
        [NotMapped]
        public bool PickOneVisible
        {
            get { return _pickOneVisible; }
            set
            {
                if (_pickOneVisible == value) return;
                _pickOneVisible = value;
                NotifyPropertyChanged(nameof(PickOneVisible));
            }
        }

        string _requiredMessageBackgroundColor;
        /// <summary>
        /// RequiredMessageBackgroundColor is separate from RequiredBackgroundColor and notifies
        /// under its own name, so the two can be bound independently.
        /// </summary>
        [NotMapped]
        public string RequiredMessageBackgroundColor
        {
            get { return _requiredMessageBackgroundColor; }
            set
            {
                if (string.Equals(_requiredMessageBackgroundColor, value, StringComparison.Ordinal)) return;
                _requiredMessageBackgroundColor = value;
                NotifyPropertyChanged(nameof(RequiredMessageBackgroundColor));
            }
        }

        /// <summary>
        /// The method is protected, so a subclass can raise notifications for its own properties
        /// with the same event.
        /// </summary>
        protected void NotifyPropertyChanged(string propertyName)
        {
            // The null-conditional call reads the delegate once, so having no subscribers is a
            // no-op. Each call creates new event args carrying the given name, and the name is not
            // checked against this class's properties.
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
