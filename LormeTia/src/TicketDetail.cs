/*
 * Holds one line of a ticket as a bindable object with property-change notices, plus a child list
 * of lines nested under it as modifiers. Most properties follow one pattern: compare the new value
 * with the field, return if they are equal, otherwise store it and raise PropertyChanged through
 * OnPropertyChanged. Properties with no NotMapped attribute are columns in the database mapping,
 * and the NotMapped ones carry screen, printing and pricing state in memory only. The constructor
 * creates the Modifiers collection and registers it for cross-thread access through a locking
 * callback. Two properties do more than store a value: ItemNameDisplay builds display text from
 * ItemName, and setting ItemStatusID picks an icon and colour and copies that colour to the line
 * and to its current modifiers.
 */
using Microsoft.VisualBasic;
using SettingsHelpers;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;
using System.Runtime.Serialization;
using static LormeTia.Enums;
using Xamarin.Forms;

namespace LormeTia;
/// <summary>
/// Each setter raises a notice only when the value really changes, so a binding that writes back
/// the value it just read causes no extra notice.
/// </summary>
public class TicketDetail : ICloneable, INotifyPropertyChanged
{
    /// <summary>
    /// Zero until a value is assigned, because a plain int field starts at its language default.
    /// </summary>
    private int _ticketDetailsId;
    /// <summary>
    /// Null by default at the field; the constructor replaces it, so a constructed line only has a
    /// null stamp if a caller clears it later.
    /// </summary>
    private DateTime? _timeDateStamp;
    /// <summary>
    /// Nullable counters and ids start at zero here rather than null, so code reading them sees 0
    /// before anything is loaded.
    /// </summary>
    private int? _ticketId = 0;
    /// <summary>
    /// Starts at 1. The separate _itemType field starts null, and nothing in this class keeps the
    /// two in step.
    /// </summary>
    private int? _itemTypeId = 1;
    private int? _itemId = 0;
    /// <summary>
    /// Money and quantity fields are doubles that start at 0.00, so sums built from them are
    /// subject to binary rounding.
    /// </summary>
    private double? _price = 0.00;
    private double? _tax = 0.00;
    /// <summary>
    /// Starts at 1, like _guestId and _miscPrinterId below, so a new line points at id 1 in each of
    /// these until a caller changes it.
    /// </summary>
    private short? _taxRateId = 1;
    private string _boundItem = "";
    private bool? _takeOut = false;
    private double? _quantity = 0.00;
    private double? _taxTotal = 0.00;
    /// <summary>
    /// Starts at 1 rather than 0, unlike most other id fields in this class.
    /// </summary>
    private int? _guestId = 1;
    private int? _miscPrinterId = 1;
    private bool? _removed = false;
    private int? _removedItemReasonId = 0;
    private int? _refundId = 0;
    private DateTime? _holdDateTime;
    private double? _iniQty = 0.00;
    private double? _deposit = 0.00;
    private string _prepPrinters = "";
    private string _prepText = "";
    private string _prepText2 = "";
    private double? _inventoryAdjust = 0.00;
    private bool? _isModifier = false;
    private bool? _isSpecialPrice = false;
    private int? _userId = 0;
    private int? _compUserId = 0;
    private int? _lineDiscountUserId = 0;
    private int? _voidUserId = 0;
    private int? _priceChangeUserId = 0;
    private string _labelPrinters = "";
    /// <summary>
    /// The three line-item discount fields are non-nullable, so they start at 0 and can never hold
    /// null, unlike most other numeric fields here.
    /// </summary>
    private double _lineItemDiscountAmount;
    private double _lineItemDiscountValue;
    private int _lineItemDiscountType;
    private double? _originalPrice = 0.00;
    private double? _inventoryAddedQty = 0.00;
    private int? _revenueCenterId = 0;
    /// <summary>
    /// The pre-tax discount fields are plain value types as well, so they start at zero and an
    /// empty discount reads as type 0, id 0 and amount 0.
    /// </summary>
    private double _preTaxDiscountAmount;
    private int _preTaxDiscountType;
    private string _preTaxDiscountName = "";
    private int _preTaxDiscountUserId;
    private int _preTaxDiscountId;
    private int? _preTaxDiscountCount = 0;
    /// <summary>
    /// Pre-tax percentage discounts start out including modifiers unless a caller turns this off.
    /// </summary>
    private bool? _preTaxPercentageDiscountIncludeModifiers = true;
    private int? _preTaxDiscountCalculation = 0;
    private string _guestName = "";
    private string _itemNotes = "";
    /// <summary>
    /// Guid.Empty until the constructor assigns a new value.
    /// </summary>
    private Guid _rowGuid;
    private bool? _isSynced = false;
    private string _storeId = "";
    private string _merchantId = "";
    private string _specialPriceText = "";
    private string _lineItemDiscountText = "";
    /// <summary>
    /// Null until set; ItemStatusID and the other code in this class never read it.
    /// </summary>
    private eItemTypeId? _itemType;
    private int? _menuCategoryId = 0;
    private bool? _excludeFromDiscounts = false;
    private bool? _takeoutNonTaxable = false;
    /// <summary>
    /// Null until the constructor runs; the ItemStatusID setter checks for null before walking it.
    /// </summary>
    private ObservableCollection<TicketDetail> _modifiers;
    private string _orderItemGuid = "";
    private string _modifierGuid = "";
    private bool? _separatorVisible = false;
    private bool? _splitButtonsVisible = false;
    private string _preptextLanguage2 = "";
    private bool? _priceByWeight = false;
    private double? _priceTotal = 0.00;
    private double? _qty = 0.00;
    private string _prepPrinterString = "";
    private double? _addRoundPrepPrintQty = 0.00;
    private string _labelPrinterString = "";
    private string _weightSuffix = "";
    private double? _priceEach = 0.00;
    private string _parentItemGuid = "";
    private bool? _markedForRemoval = false;
    private double? _bottleDeposit = 0.00;
    private double? _initialQty = 0.00;
    /// <summary>
    /// Read by the ItemStatusID setter as the fill for the null and unknown status cases.
    /// </summary>
    private string _appThemeDark = "";
    /// <summary>
    /// Starts at 15 when nothing else sets it.
    /// </summary>
    private int? _itemNameLength = 15;
    /// <summary>
    /// Not mapped, unlike _holdDateTime; the constructor gives both the same moment, but each one
    /// changes on its own after that.
    /// </summary>
    private DateTime? _holdTime;
    private double? _containerCharge = 0.00;
    private int? _discountQty = 0;
    private int? _discountId = 0;
    private bool? _excludeFromCombos = false;
    private int? _comboQty = 0;
    private int? _tmpComboQty = 0;
    private int? _callCenterTicketDetailsID = 0;
    private int? _callCenterOrderId = 0;
    private string _foregroundColor = "";
    private string _itemStatusIconData = "";
    private string _itemStatusIconFill = "";
    private string _orderItemDisplay = "";
    private string _modifiersDisplay = "";
    /// <summary>
    /// Null until an image is assigned; Clone copies the reference, so two clones hold the same
    /// array.
    /// </summary>
    private byte[] _webImage;
    private string _webDescription = "";
    private int? _menuTypeId = 0;
    private int? _terminalId = 0;
    private int? _originalTicketDetailsId = 0;
    private int _parentDetailId;
    private string _itemNameLanguage2 = "";
    private string _itemName = "";
    private string _itemNameDisplay;
    /// <summary>
    /// Starts null, so assigning null as the first status returns at once and leaves
    /// ItemStatusIconFill and ItemStatusIconData at their empty-string defaults.
    /// </summary>
    private int? _itemStatusID;

    /// <summary>
    /// New lines start with both timestamps, HoldTime and a fresh RowGuid set to the moment of
    /// creation. Any failure is logged and swallowed, so a partly built object can still be
    /// returned.
    /// </summary>
    public TicketDetail()
    {
        // One try covers every step, so if an early step throws, the later ones are skipped and
        // the object keeps its field defaults for them.
        try
        {
            // Created first because the synchronization call below needs this exact collection
            // instance.
            Modifiers = new ObservableCollection<TicketDetail>();
            // Local time from DateTime.Now, read separately for each property, so the three stamps
            // can differ by a few ticks.
            TimeDateStamp = DateTime.Now;
            HoldDateTime = DateTime.Now;
            HoldTime = DateTime.Now;
            // A new value for each constructed line; Clone does not run the constructor, so a
            // clone keeps the same RowGuid as its source.
            RowGuid = Guid.NewGuid();
            // Lets Xamarin.Forms read and change Modifiers from more than one thread, with each
            // access run through the callback below, which holds a lock on the collection.
            BindingBase.EnableCollectionSynchronization(Modifiers, null, ObservableCollectionCallback);
        }
        catch (Exception ex)
        {
            // Failures are only logged; a caller gets the object back with no sign that setup
            // failed.
            ErrorLog.WriteErrorLog(ex);
        }
    }

    /// <summary>
    /// Every access the binding layer makes to Modifiers runs while holding the collection's lock.
    /// Code that changes Modifiers elsewhere must lock the same collection object to take part in
    /// this.
    /// </summary>
    private void ObservableCollectionCallback(IEnumerable collection, object context, Action accessMethod, bool writeAccess)
    {
        try
        {
            // Locks the collection instance itself, so any other code that locks on Modifiers is
            // serialized with binding access.
            lock (collection)
            {
                // The access is run synchronously inside the lock; an exception it throws is
                // logged rather than passed back to the binding layer.
                accessMethod?.Invoke();
            }
        }
        catch (Exception ex)
        {
            ErrorLog.WriteErrorLog(ex);
        }
    }

    /// <summary>
    /// A shallow copy: the clone shares the same Modifiers collection and WebImage array with the
    /// original, so changing either list changes both. Returns null only if copying throws.
    /// </summary>
    public object Clone()
    {
        try
        {
            // MemberwiseClone copies every field, including the backing delegate of the
            // PropertyChanged event, so handlers subscribed to the source are also subscribed to
            // the clone.
            return MemberwiseClone();
        }
        catch (Exception ex)
        {
            ErrorLog.WriteErrorLog(ex);
        }
        // Reached only when MemberwiseClone throws, so callers that cast the result must allow for
        // null.
        return null;
    }
    /// <summary>
    /// Marks the primary key for the data-annotation mapping; a value of 0 is how a line that has
    /// not yet been stored looks.
    /// </summary>
    [Key]
    public int TicketDetailsId
    {
        get => _ticketDetailsId;
        set
        {
            // Plain int comparison: assigning the current id again raises nothing.
            if (_ticketDetailsId == value) return;
            _ticketDetailsId = value;
            OnPropertyChanged(nameof(TicketDetailsId));
        }
    }
    /// <summary>
    /// Maps to a datetime2 column, which covers a wider date range and finer precision than
    /// datetime.
    /// </summary>
    [Column(TypeName = "datetime2")]
    public DateTime? TimeDateStamp
    {
        get => _timeDateStamp;
        set
        {
            // DateTime equality compares ticks only and ignores Kind, so a value that differs only
            // in Kind raises no notice.
            if (_timeDateStamp == value) return;
            _timeDateStamp = value;
            OnPropertyChanged(nameof(TimeDateStamp));
        }
    }
    public int? TicketId
    {
        get => _ticketId;
        set
        {
            // Lifted == on int?: two nulls count as equal, and a null against 0 counts as a
            // change, so moving from 0 to null raises a notice.
            if (_ticketId == value) return;
            _ticketId = value;
            OnPropertyChanged(nameof(TicketId));
        }
    }
    public int? ItemTypeId
    {
        get => _itemTypeId;
        set
        {
            if (_itemTypeId == value) return;
            _itemTypeId = value;
            OnPropertyChanged(nameof(ItemTypeId));
        }
    }
    public int? ItemId
    {
        get => _itemId;
        set
        {
            if (_itemId == value) return;
            _itemId = value;
            OnPropertyChanged(nameof(ItemId));
        }
    }
    public double? Price
    {
        get => _price;
        set
        {
            // Exact double comparison: 1.1 + 2.2 and 3.3 are not equal as doubles, so a recomputed
            // price that rounds to the same figure can still raise a notice.
            if (_price == value) return;
            _price = value;
            OnPropertyChanged(nameof(Price));
        }
    }
    public double? Tax
    {
        get => _tax;
        set
        {
            if (_tax == value) return;
            _tax = value;
            OnPropertyChanged(nameof(Tax));
        }
    }
    public short? TaxRateId
    {
        get => _taxRateId;
        set
        {
            if (_taxRateId == value) return;
            _taxRateId = value;
            OnPropertyChanged(nameof(TaxRateId));
        }
    }
    /// <summary>
    /// StringLength is a validation attribute; the setter does not trim, so a longer value is
    /// stored here as is and is only checked wherever validation runs.
    /// </summary>
    [StringLength(50)]
    public string BoundItem
    {
        get => _boundItem;
        set
        {
            if (_boundItem == value) return;
            _boundItem = value;
            OnPropertyChanged(nameof(BoundItem));
        }
    }
    public bool? TakeOut
    {
        get => _takeOut;
        set
        {
            if (_takeOut == value) return;
            _takeOut = value;
            OnPropertyChanged(nameof(TakeOut));
        }
    }
    public double? Quantity
    {
        get => _quantity;
        set
        {
            // Mapped to the database, unlike the separate in-memory Qty property further down.
            if (_quantity == value) return;
            _quantity = value;
            OnPropertyChanged(nameof(Quantity));
        }
    }
    public double? TaxTotal
    {
        get => _taxTotal;
        set
        {
            if (_taxTotal == value) return;
            _taxTotal = value;
            OnPropertyChanged(nameof(TaxTotal));
        }
    }
    public int? GuestId
    {
        get => _guestId;
        set
        {
            if (_guestId == value) return;
            _guestId = value;
            OnPropertyChanged(nameof(GuestId));
        }
    }
    public int? MiscPrinterId
    {
        get => _miscPrinterId;
        set
        {
            if (_miscPrinterId == value) return;
            _miscPrinterId = value;
            OnPropertyChanged(nameof(MiscPrinterId));
        }
    }
    public bool? Removed
    {
        get => _removed;
        set
        {
            if (_removed == value) return;
            _removed = value;
            OnPropertyChanged(nameof(Removed));
        }
    }
    public int? RemovedItemReasonId
    {
        get => _removedItemReasonId;
        set
        {
            if (_removedItemReasonId == value) return;
            _removedItemReasonId = value;
            OnPropertyChanged(nameof(RemovedItemReasonId));
        }
    }
    public int? RefundId
    {
        get => _refundId;
        set
        {
            if (_refundId == value) return;
            _refundId = value;
            OnPropertyChanged(nameof(RefundId));
        }
    }
    [Column(TypeName = "datetime2")]
    public DateTime? HoldDateTime
    {
        get => _holdDateTime;
        set
        {
            if (_holdDateTime == value) return;
            _holdDateTime = value;
            OnPropertyChanged(nameof(HoldDateTime));
        }
    }
    public double? IniQty
    {
        get => _iniQty;
        set
        {
            // Mapped; InitialQty further down is a separate in-memory value, and nothing here
            // copies one into the other.
            if (_iniQty == value) return;
            _iniQty = value;
            OnPropertyChanged(nameof(IniQty));
        }
    }
    public double? Deposit
    {
        get => _deposit;
        set
        {
            if (_deposit == value) return;
            _deposit = value;
            OnPropertyChanged(nameof(Deposit));
        }
    }
    /// <summary>
    /// The limits on PrepPrinters, PrepText and PrepText2 are 100 characters each, larger than the
    /// 50 used for BoundItem.
    /// </summary>
    [StringLength(100)]
    public string PrepPrinters
    {
        get => _prepPrinters;
        set
        {
            if (_prepPrinters == value) return;
            _prepPrinters = value;
            OnPropertyChanged(nameof(PrepPrinters));
        }
    }
    [StringLength(100)]
    public string PrepText
    {
        get => _prepText;
        set
        {
            if (_prepText == value) return;
            _prepText = value;
            OnPropertyChanged(nameof(PrepText));
        }
    }
    [StringLength(100)]
    public string PrepText2
    {
        get => _prepText2;
        set
        {
            if (_prepText2 == value) return;
            _prepText2 = value;
            OnPropertyChanged(nameof(PrepText2));
        }
    }
    public double? InventoryAdjust
    {
        get => _inventoryAdjust;
        set
        {
            if (_inventoryAdjust == value) return;
            _inventoryAdjust = value;
            OnPropertyChanged(nameof(InventoryAdjust));
        }
    }
    public bool? IsModifier
    {
        get => _isModifier;
        set
        {
            if (_isModifier == value) return;
            _isModifier = value;
            OnPropertyChanged(nameof(IsModifier));
        }
    }
    public bool? IsSpecialPrice
    {
        get => _isSpecialPrice;
        set
        {
            if (_isSpecialPrice == value) return;
            _isSpecialPrice = value;
            OnPropertyChanged(nameof(IsSpecialPrice));
        }
    }
    public int? UserId
    {
        get => _userId;
        set
        {
            if (_userId == value) return;
            _userId = value;
            OnPropertyChanged(nameof(UserId));
        }
    }
    public int? CompUserId
    {
        get => _compUserId;
        set
        {
            if (_compUserId == value) return;
            _compUserId = value;
            OnPropertyChanged(nameof(CompUserId));
        }
    }
    public int? LineDiscountUserId
    {
        get => _lineDiscountUserId;
        set
        {
            if (_lineDiscountUserId == value) return;
            _lineDiscountUserId = value;
            OnPropertyChanged(nameof(LineDiscountUserId));
        }
    }
    public int? VoidUserId
    {
        get => _voidUserId;
        set
        {
            if (_voidUserId == value) return;
            _voidUserId = value;
            OnPropertyChanged(nameof(VoidUserId));
        }
    }
    public int? PriceChangeUserId
    {
        get => _priceChangeUserId;
        set
        {
            if (_priceChangeUserId == value) return;
            _priceChangeUserId = value;
            OnPropertyChanged(nameof(PriceChangeUserId));
        }
    }
    /// <summary>
    /// Allows only 5 characters, far fewer than PrepPrinters.
    /// </summary>
    [StringLength(5)]
    public string LabelPrinters
    {
        get => _labelPrinters;
        set
        {
            if (_labelPrinters == value) return;
            _labelPrinters = value;
            OnPropertyChanged(nameof(LabelPrinters));
        }
    }
    public double LineItemDiscountAmount
    {
        get => _lineItemDiscountAmount;
        set
        {
            // Exact comparison on a non-nullable double; assigning double.NaN always counts as a
            // change, because NaN never equals itself.
            if (_lineItemDiscountAmount == value) return;
            _lineItemDiscountAmount = value;
            OnPropertyChanged(nameof(LineItemDiscountAmount));
        }
    }
    public double LineItemDiscountValue
    {
        get => _lineItemDiscountValue;
        set
        {
            if (_lineItemDiscountValue == value) return;
            _lineItemDiscountValue = value;
            OnPropertyChanged(nameof(LineItemDiscountValue));
        }
    }
    public int LineItemDiscountType
    {
        get => _lineItemDiscountType;
        set
        {
            if (_lineItemDiscountType == value) return;
            _lineItemDiscountType = value;
            OnPropertyChanged(nameof(LineItemDiscountType));
        }
    }
    /// <summary>
    /// Kept apart from Price; nothing in this class copies one into the other when the price
    /// changes.
    /// </summary>
    public double? OriginalPrice
    {
        get => _originalPrice;
        set
        {
            if (_originalPrice == value) return;
            _originalPrice = value;
            OnPropertyChanged(nameof(OriginalPrice));
        }
    }
    public double? InventoryAddedQty
    {
        get => _inventoryAddedQty;
        set
        {
            if (_inventoryAddedQty == value) return;
            _inventoryAddedQty = value;
            OnPropertyChanged(nameof(InventoryAddedQty));
        }
    }
    public int? RevenueCenterId
    {
        get => _revenueCenterId;
        set
        {
            if (_revenueCenterId == value) return;
            _revenueCenterId = value;
            OnPropertyChanged(nameof(RevenueCenterId));
        }
    }
    public double PreTaxDiscountAmount
    {
        get => _preTaxDiscountAmount;
        set
        {
            if (_preTaxDiscountAmount == value) return;
            _preTaxDiscountAmount = value;
            OnPropertyChanged(nameof(PreTaxDiscountAmount));
        }
    }
    public int PreTaxDiscountType
    {
        get => _preTaxDiscountType;
        set
        {
            if (_preTaxDiscountType == value) return;
            _preTaxDiscountType = value;
            OnPropertyChanged(nameof(PreTaxDiscountType));
        }
    }
    /// <summary>
    /// Mapped with no StringLength attribute, so the mapping sets no length limit for it.
    /// </summary>
    public string PreTaxDiscountName
    {
        get => _preTaxDiscountName;
        set
        {
            if (_preTaxDiscountName == value) return;
            _preTaxDiscountName = value;
            OnPropertyChanged(nameof(PreTaxDiscountName));
        }
    }
    public int PreTaxDiscountUserId
    {
        get => _preTaxDiscountUserId;
        set
        {
            if (_preTaxDiscountUserId == value) return;
            _preTaxDiscountUserId = value;
            OnPropertyChanged(nameof(PreTaxDiscountUserId));
        }
    }
    public int PreTaxDiscountId
    {
        get => _preTaxDiscountId;
        set
        {
            if (_preTaxDiscountId == value) return;
            _preTaxDiscountId = value;
            OnPropertyChanged(nameof(PreTaxDiscountId));
        }
    }
    /// <summary>
    /// Kept in memory only; it is not saved with the line.
    /// </summary>
    [NotMapped]
    public int? PreTaxDiscountCount
    {
        get => _preTaxDiscountCount;
        set
        {
            if (_preTaxDiscountCount == value) return;
            _preTaxDiscountCount = value;
            OnPropertyChanged(nameof(PreTaxDiscountCount));
        }
    }
    /// <summary>
    /// Excluded both from the database and from serialized copies, so it resets to its default
    /// after a round trip.
    /// </summary>
    [IgnoreDataMember]
    [NotMapped]
    public bool? PreTaxPercentageDiscountIncludeModifiers
    {
        get => _preTaxPercentageDiscountIncludeModifiers;
        set
        {
            if (_preTaxPercentageDiscountIncludeModifiers == value) return;
            _preTaxPercentageDiscountIncludeModifiers = value;
            OnPropertyChanged(nameof(PreTaxPercentageDiscountIncludeModifiers));
        }
    }
    /// <summary>
    /// Excluded from both the database and serialized copies, like the flag above, so it returns to
    /// 0 after a round trip.
    /// </summary>
    [IgnoreDataMember]
    [NotMapped]
    public int? PreTaxDiscountCalculation
    {
        get => _preTaxDiscountCalculation;
        set
        {
            if (_preTaxDiscountCalculation == value) return;
            _preTaxDiscountCalculation = value;
            OnPropertyChanged(nameof(PreTaxDiscountCalculation));
        }
    }
    [StringLength(50)]
    public string GuestName
    {
        get => _guestName;
        set
        {
            if (_guestName == value) return;
            _guestName = value;
            OnPropertyChanged(nameof(GuestName));
        }
    }
    [StringLength(50)]
    public string ItemNotes
    {
        get => _itemNotes;
        set
        {
            if (_itemNotes == value) return;
            _itemNotes = value;
            OnPropertyChanged(nameof(ItemNotes));
        }
    }
    /// <summary>
    /// Guid is a value type, so this compares all sixteen bytes.
    /// </summary>
    public Guid RowGuid
    {
        get => _rowGuid;
        set
        {
            if (_rowGuid == value) return;
            _rowGuid = value;
            OnPropertyChanged(nameof(RowGuid));
        }
    }
    public bool? IsSynced
    {
        get => _isSynced;
        set
        {
            if (_isSynced == value) return;
            _isSynced = value;
            OnPropertyChanged(nameof(IsSynced));
        }
    }
    /// <summary>
    /// StoreId and MerchantId are kept in memory only and start as empty strings, not null.
    /// </summary>
    [NotMapped]
    public string StoreId
    {
        get => _storeId;
        set
        {
            if (_storeId == value) return;
            _storeId = value;
            OnPropertyChanged(nameof(StoreId));
        }
    }
    [NotMapped]
    public string MerchantId
    {
        get => _merchantId;
        set
        {
            if (_merchantId == value) return;
            _merchantId = value;
            OnPropertyChanged(nameof(MerchantId));
        }
    }
    [NotMapped]
    public string SpecialPriceText
    {
        get => _specialPriceText;
        set
        {
            if (_specialPriceText == value) return;
            _specialPriceText = value;
            OnPropertyChanged(nameof(SpecialPriceText));
        }
    }
    [NotMapped]
    public string LineItemDiscountText
    {
        get => _lineItemDiscountText;
        set
        {
            if (_lineItemDiscountText == value) return;
            _lineItemDiscountText = value;
            OnPropertyChanged(nameof(LineItemDiscountText));
        }
    }
    /// <summary>
    /// Nullable enum; it starts null even though ItemTypeId starts at 1.
    /// </summary>
    [NotMapped]
    public eItemTypeId? ItemType
    {
        get => _itemType;
        set
        {
            // Compares the enum values, so two nulls are equal and null against any member counts
            // as a change.
            if (_itemType == value) return;
            _itemType = value;
            OnPropertyChanged(nameof(ItemType));
        }
    }
    [NotMapped]
    public int? MenuCategoryId
    {
        get => _menuCategoryId;
        set
        {
            if (_menuCategoryId == value) return;
            _menuCategoryId = value;
            OnPropertyChanged(nameof(MenuCategoryId));
        }
    }
    [NotMapped]
    public bool? ExcludeFromDiscounts
    {
        get => _excludeFromDiscounts;
        set
        {
            if (_excludeFromDiscounts == value) return;
            _excludeFromDiscounts = value;
            OnPropertyChanged(nameof(ExcludeFromDiscounts));
        }
    }
    [NotMapped]
    public bool? TakeoutNonTaxable
    {
        get => _takeoutNonTaxable;
        set
        {
            if (_takeoutNonTaxable == value) return;
            _takeoutNonTaxable = value;
            OnPropertyChanged(nameof(TakeoutNonTaxable));
        }
    }
    /// <summary>
    /// Replacing the collection does not move the synchronization set up in the constructor to the
    /// new collection.
    /// </summary>
    [NotMapped]
    public ObservableCollection<TicketDetail> Modifiers
    {
        // Returns the live collection, not a copy; changes made through it go straight into this
        // line's modifier list.
        get => _modifiers;
        set
        {
            // Compares by reference, so assigning a different collection with the same items still
            // raises a change notice.
            if (Equals(_modifiers, value)) return;
            _modifiers = value;
            OnPropertyChanged(nameof(Modifiers));
        }
    }
    [NotMapped]
    public string OrderItemGuid
    {
        get => _orderItemGuid;
        set
        {
            if (_orderItemGuid == value) return;
            _orderItemGuid = value;
            OnPropertyChanged(nameof(OrderItemGuid));
        }
    }
    [NotMapped]
    public string ModifierGuid
    {
        get => _modifierGuid;
        set
        {
            if (_modifierGuid == value) return;
            _modifierGuid = value;
            OnPropertyChanged(nameof(ModifierGuid));
        }
    }
    /// <summary>
    /// Screen layout flags are excluded from the database and from serialization, so a copy that is
    /// stored or deserialized starts with both at false.
    /// </summary>
    [NotMapped]
    [IgnoreDataMember]
    public bool? SeparatorVisible
    {
        get => _separatorVisible;
        set
        {
            if (_separatorVisible == value) return;
            _separatorVisible = value;
            OnPropertyChanged(nameof(SeparatorVisible));
        }
    }
    [NotMapped]
    [IgnoreDataMember]
    public bool? SplitButtonsVisible
    {
        get => _splitButtonsVisible;
        set
        {
            if (_splitButtonsVisible == value) return;
            _splitButtonsVisible = value;
            OnPropertyChanged(nameof(SplitButtonsVisible));
        }
    }
    [NotMapped]
    public string PreptextLanguage2
    {
        get => _preptextLanguage2;
        set
        {
            if (_preptextLanguage2 == value) return;
            _preptextLanguage2 = value;
            OnPropertyChanged(nameof(PreptextLanguage2));
        }
    }
    [NotMapped]
    public bool? PriceByWeight
    {
        get => _priceByWeight;
        set
        {
            if (_priceByWeight == value) return;
            _priceByWeight = value;
            OnPropertyChanged(nameof(PriceByWeight));
        }
    }
    /// <summary>
    /// A stored value, not worked out from Price and Qty; whoever fills it is responsible for
    /// keeping it current.
    /// </summary>
    [NotMapped]
    public double? PriceTotal
    {
        get => _priceTotal;
        set
        {
            if (_priceTotal == value) return;
            _priceTotal = value;
            OnPropertyChanged(nameof(PriceTotal));
        }
    }
    /// <summary>
    /// In memory only and separate from Quantity; setting one does not change the other.
    /// </summary>
    [NotMapped]
    public double? Qty
    {
        get => _qty;
        set
        {
            if (_qty == value) return;
            _qty = value;
            OnPropertyChanged(nameof(Qty));
        }
    }
    [NotMapped]
    public string PrepPrinterString
    {
        get => _prepPrinterString;
        set
        {
            if (_prepPrinterString == value) return;
            _prepPrinterString = value;
            OnPropertyChanged(nameof(PrepPrinterString));
        }
    }
    [NotMapped]
    public double? AddRoundPrepPrintQty
    {
        get => _addRoundPrepPrintQty;
        set
        {
            if (_addRoundPrepPrintQty == value) return;
            _addRoundPrepPrintQty = value;
            OnPropertyChanged(nameof(AddRoundPrepPrintQty));
        }
    }
    [NotMapped]
    public string LabelPrinterString
    {
        get => _labelPrinterString;
        set
        {
            if (_labelPrinterString == value) return;
            _labelPrinterString = value;
            OnPropertyChanged(nameof(LabelPrinterString));
        }
    }
    [NotMapped]
    public string WeightSuffix
    {
        get => _weightSuffix;
        set
        {
            if (_weightSuffix == value) return;
            _weightSuffix = value;
            OnPropertyChanged(nameof(WeightSuffix));
        }
    }
    /// <summary>
    /// Stored like PriceTotal and not derived from Price in this class.
    /// </summary>
    [NotMapped]
    public double? PriceEach
    {
        get => _priceEach;
        set
        {
            if (_priceEach == value) return;
            _priceEach = value;
            OnPropertyChanged(nameof(PriceEach));
        }
    }
    /// <summary>
    /// Holds a string, not a Guid, and starts empty, so an empty string here means no parent has
    /// been recorded.
    /// </summary>
    [NotMapped]
    public string ParentItemGuid
    {
        get => _parentItemGuid;
        set
        {
            if (_parentItemGuid == value) return;
            _parentItemGuid = value;
            OnPropertyChanged(nameof(ParentItemGuid));
        }
    }
    /// <summary>
    /// In memory only; the mapped Removed flag is a separate value.
    /// </summary>
    [NotMapped]
    public bool? MarkedForRemoval
    {
        get => _markedForRemoval;
        set
        {
            if (_markedForRemoval == value) return;
            _markedForRemoval = value;
            OnPropertyChanged(nameof(MarkedForRemoval));
        }
    }
    [NotMapped]
    public double? BottleDeposit
    {
        get => _bottleDeposit;
        set
        {
            if (_bottleDeposit == value) return;
            _bottleDeposit = value;
            OnPropertyChanged(nameof(BottleDeposit));
        }
    }
    [NotMapped]
    public double? InitialQty
    {
        get => _initialQty;
        set
        {
            if (_initialQty == value) return;
            _initialQty = value;
            OnPropertyChanged(nameof(InitialQty));
        }
    }
    /// <summary>
    /// Its value becomes the icon fill and text colour when the status is null or unknown, so it
    /// should be set before ItemStatusID for that colour to take effect.
    /// </summary>
    [NotMapped]
    public string AppThemeDark
    {
        get => _appThemeDark;
        set
        {
            if (_appThemeDark == value) return;
            _appThemeDark = value;
            OnPropertyChanged(nameof(AppThemeDark));
        }
    }
    /// <summary>
    /// Only stored and announced here; ItemNameDisplay does not use it to shorten the name.
    /// </summary>
    [NotMapped]
    public int? ItemNameLength
    {
        get => _itemNameLength;
        set
        {
            if (_itemNameLength == value) return;
            _itemNameLength = value;
            OnPropertyChanged(nameof(ItemNameLength));
        }
    }
    /// <summary>
    /// Not mapped, so it is lost when the line is saved and reloaded, while HoldDateTime is kept.
    /// </summary>
    [NotMapped]
    public DateTime? HoldTime
    {
        get => _holdTime;
        set
        {
            if (_holdTime == value) return;
            _holdTime = value;
            OnPropertyChanged(nameof(HoldTime));
        }
    }
    [NotMapped]
    public double? ContainerCharge
    {
        get => _containerCharge;
        set
        {
            if (_containerCharge == value) return;
            _containerCharge = value;
            OnPropertyChanged(nameof(ContainerCharge));
        }
    }
    [NotMapped]
    public int? DiscountQty
    {
        get => _discountQty;
        set
        {
            if (_discountQty == value) return;
            _discountQty = value;
            OnPropertyChanged(nameof(DiscountQty));
        }
    }
    [NotMapped]
    public int? DiscountId
    {
        get => _discountId;
        set
        {
            if (_discountId == value) return;
            _discountId = value;
            OnPropertyChanged(nameof(DiscountId));
        }
    }
    [NotMapped]
    public bool? ExcludeFromCombos
    {
        get => _excludeFromCombos;
        set
        {
            if (_excludeFromCombos == value) return;
            _excludeFromCombos = value;
            OnPropertyChanged(nameof(ExcludeFromCombos));
        }
    }
    [NotMapped]
    public int? ComboQty
    {
        get => _comboQty;
        set
        {
            if (_comboQty == value) return;
            _comboQty = value;
            OnPropertyChanged(nameof(ComboQty));
        }
    }
    /// <summary>
    /// A second, in-memory combo count beside ComboQty; the two are not linked here.
    /// </summary>
    [NotMapped]
    public int? tmpComboQty
    {
        get => _tmpComboQty;
        set
        {
            if (_tmpComboQty == value) return;
            _tmpComboQty = value;
            OnPropertyChanged(nameof(tmpComboQty));
        }
    }
    [NotMapped]
    public int? CallCenterTicketDetailsID
    {
        get => _callCenterTicketDetailsID;
        set
        {
            if (_callCenterTicketDetailsID == value) return;
            _callCenterTicketDetailsID = value;
            OnPropertyChanged(nameof(CallCenterTicketDetailsID));
        }
    }
    [NotMapped]
    public int? CallCenterOrderId
    {
        get => _callCenterOrderId;
        set
        {
            if (_callCenterOrderId == value) return;
            _callCenterOrderId = value;
            OnPropertyChanged(nameof(CallCenterOrderId));
        }
    }
    /// <summary>
    /// Written by the ItemStatusID setter and can also be set directly; a later status change
    /// overwrites a value set by hand.
    /// </summary>
    [NotMapped]
    public string ForegroundColor
    {
        get => _foregroundColor;
        set
        {
            if (_foregroundColor == value) return;
            _foregroundColor = value;
            OnPropertyChanged(nameof(ForegroundColor));
        }
    }
    /// <summary>
    /// Holds the glyph text that ItemStatusID chooses, as a one-character string.
    /// </summary>
    [NotMapped]
    public string ItemStatusIconData
    {
        get => _itemStatusIconData;
        set
        {
            if (_itemStatusIconData == value) return;
            _itemStatusIconData = value;
            OnPropertyChanged(nameof(ItemStatusIconData));
        }
    }
    [NotMapped]
    public string ItemStatusIconFill
    {
        get => _itemStatusIconFill;
        set
        {
            if (_itemStatusIconFill == value) return;
            _itemStatusIconFill = value;
            OnPropertyChanged(nameof(ItemStatusIconFill));
        }
    }
    [NotMapped]
    public string OrderItemDisplay
    {
        get => _orderItemDisplay;
        set
        {
            if (_orderItemDisplay == value) return;
            _orderItemDisplay = value;
            OnPropertyChanged(nameof(OrderItemDisplay));
        }
    }
    [NotMapped]
    public string ModifiersDisplay
    {
        get => _modifiersDisplay;
        set
        {
            if (_modifiersDisplay == value) return;
            _modifiersDisplay = value;
            OnPropertyChanged(nameof(ModifiersDisplay));
        }
    }
    [NotMapped]
    public byte[] WebImage
    {
        get => _webImage;
        set
        {
            // Compares array references, not contents, so a new array with identical bytes still
            // counts as a change.
            if (Equals(_webImage, value)) return;
            _webImage = value;
            OnPropertyChanged(nameof(WebImage));
        }
    }
    [NotMapped]
    public string WebDescription
    {
        get => _webDescription;
        set
        {
            if (_webDescription == value) return;
            _webDescription = value;
            OnPropertyChanged(nameof(WebDescription));
        }
    }
    [NotMapped]
    public int? MenuTypeId
    {
        get => _menuTypeId;
        set
        {
            if (_menuTypeId == value) return;
            _menuTypeId = value;
            OnPropertyChanged(nameof(MenuTypeId));
        }
    }
    [NotMapped]
    public int? TerminalId
    {
        get => _terminalId;
        set
        {
            if (_terminalId == value) return;
            _terminalId = value;
            OnPropertyChanged(nameof(TerminalId));
        }
    }
    [NotMapped]
    public int? OriginalTicketDetailsId
    {
        get => _originalTicketDetailsId;
        set
        {
            if (_originalTicketDetailsId == value) return;
            _originalTicketDetailsId = value;
            OnPropertyChanged(nameof(OriginalTicketDetailsId));
        }
    }
    /// <summary>
    /// The TicketDetailsId of the line this one was made from; the split by item matches lines by it.
    /// </summary>
    [NotMapped]
    public int ParentDetailId
    {
        get => _parentDetailId;
        set
        {
            if (_parentDetailId == value) return;
            _parentDetailId = value;
            OnPropertyChanged(nameof(ParentDetailId));
        }
    }

    /// <summary>
    /// Mapped with no length limit and not split on "@"; only ItemName feeds ItemNameDisplay.
    /// </summary>
    public string ItemNameLanguage2
    {
        get => _itemNameLanguage2;
        set
        {
            if (_itemNameLanguage2 == value) return;
            _itemNameLanguage2 = value;
            OnPropertyChanged(nameof(ItemNameLanguage2));
        }
    }

    /// <summary>
    /// Changing ItemName is the only way the display text changes, because ItemNameDisplay has no
    /// stored value of its own.
    /// </summary>
    [StringLength(50)]
    public string ItemName
    {
        // Has no numbered comparison of its own for null and empty.
        get => _itemName;
        set
        {
            // Catches the same reference or an identical string before the null-and-empty check
            // below.
            if (_itemName == value) return;
            // Treats null and the empty string as equal, so switching between them raises no
            // notice. ItemNameDisplay is raised too because it is derived from this name.
            if ((_itemName ?? "") != (value ?? ""))
            {
                // Both notices follow the write, so a handler for ItemNameDisplay reads the new
                // name.
                _itemName = value;
                OnPropertyChanged(nameof(ItemName));
                OnPropertyChanged(nameof(ItemNameDisplay));
            }
        }
    }

    /// <summary>
    /// Computed from ItemName on every read; the stored _itemNameDisplay is never returned, so
    /// setting this property only raises a change notice and does not alter what is shown.
    /// </summary>
    [NotMapped]
    public string ItemNameDisplay
    {
        get
        {
            // Starts as the raw name, so a name with no "@" is returned unchanged: "Burger" shows
            // as "Burger".
            string displayString = _itemName;
            var displayString2 = "";
            // Reads through the ItemName property, which returns the same field, so both branches
            // see one value.
            if (ItemName != null)
            {
                // An "@" splits the name over two lines. For example "Burger@Large" shows as
                // "Burger", a new line, then "Large". Only the first two parts are kept, so
                // "A@B@C" shows "A" and "B".
                if (ItemName.Contains("@"))
                {
                    string[] parsedString;
                    // Split returns every part, including empty ones, so "Burger@" gives "Burger"
                    // and an empty second line.
                    parsedString = ItemName.Split('@');
                    // With a name of just "@" the split gives two empty strings, and the result is
                    // a lone line break.
                    if (parsedString.Length > 1)
                    {
                        displayString = parsedString[0];
                        displayString2 = parsedString[1];
                    }
                    // Uses Environment.NewLine, so the break is whatever line ending the running
                    // platform uses.
                    displayString = displayString + Environment.NewLine + displayString2;
                }
            }
            else
                displayString = _itemName;
            // Null when ItemName is null, because the else branch copies the null field.
            return displayString;
        }
        set
        {
            // The field it writes is never read by the getter, so the notice it raises leads
            // bindings to read the text derived from ItemName again.
            if (_itemNameDisplay == value) return;
            if ((_itemNameDisplay ?? "") != (value ?? ""))
            {
                _itemNameDisplay = value;
                OnPropertyChanged(nameof(ItemNameDisplay));
            }
        }
    }

    /// <summary>
    /// Setting a status also restyles the line: it picks an icon fill colour and an icon glyph,
    /// copies the fill to ForegroundColor and to every modifier's ForegroundColor, and only then
    /// stores the new status. Setting the same value again does nothing, so the colours are not
    /// reapplied.
    /// </summary>
    public int? ItemStatusID
    {
        get => _itemStatusID;
        set
        {
            // Lifted int? comparison: null to null and a status to the same status both return
            // here before any colour work.
            if (_itemStatusID == value) return;
            // The fill and glyph strings are rebuilt on every change of status; no value is cached
            // on the object.
            string recallFill;
            string holdFill;
            string removeFill;
            string compFill;
            string comboDiscountFill;
            string timeBasedActiveFill;
            string timeBasedStoppedFill;
            // Read once here so that the default case and the null case both use the same value.
            // If AppThemeDark is still empty when the status is set, the fill becomes an empty
            // string.
            var themeFill = AppThemeDark;
            // Fills are colour names as plain strings; this class only passes them on, and
            // whatever binds to the fill reads the name.
            recallFill = "Gray";
            holdFill = "Indigo";
            removeFill = "Red";
            compFill = "DarkOrange";
            comboDiscountFill = "Crimson";
            timeBasedActiveFill = "Orange";
            timeBasedStoppedFill = "IndianRed";
            string defaultGlyph;
            string recallGlyph;
            // These glyph strings are passed to the icon as text; defaultGlyph is used for the null
            // and unknown status cases, and the others pair one to one with statuses 1 to 7 below.
            defaultGlyph = Strings.ChrW(61537).ToString();
            // ChrW turns each number into a single char, and ToString makes it a one-character
            // string for ItemStatusIconData.
            recallGlyph = Strings.ChrW(61475).ToString();
            string holdGlyph;
            string removeGlyph;
            holdGlyph = Strings.ChrW(62091).ToString();
            removeGlyph = Strings.ChrW(61944).ToString();
            string compGlyph;
            string comboDiscountGlyph;
            compGlyph = Strings.ChrW(61445).ToString();
            comboDiscountGlyph = Strings.ChrW(63046).ToString();
            string timeBasedActiveGlyph;
            string timeBasedStoppedGlyph;
            timeBasedActiveGlyph = Strings.ChrW(61463).ToString();
            timeBasedStoppedGlyph = Strings.ChrW(63555).ToString();
            // A null status takes the same fill and glyph as an unknown number, so clearing the
            // status resets the line to the theme colour.
            if (value.HasValue)
            {
                // Statuses 1 to 7 each map to a fixed colour name and glyph; any other number,
                // including zero or a negative, falls to the default branch.
                switch (value.GetValueOrDefault())
                {
                    // Case labels cast the eItemStatusID members to int, so the switch compares
                    // raw numbers against the enum's underlying values.
                    case (int)Enums.eItemStatusID.RecallItem:
                        {
                            // For example, setting HoldItem after RecallItem changes the fill from
                            // "Gray" to "Indigo", and the glyph from recallGlyph to holdGlyph.
                            ItemStatusIconFill = recallFill;
                            ItemStatusIconData = recallGlyph;
                            break;
                        }

                    case (int)Enums.eItemStatusID.HoldItem:
                        {
                            ItemStatusIconFill = holdFill;
                            ItemStatusIconData = holdGlyph;
                            break;
                        }

                    case (int)Enums.eItemStatusID.RemoveItem:
                        {
                            ItemStatusIconFill = removeFill;
                            ItemStatusIconData = removeGlyph;
                            break;
                        }

                    case (int)Enums.eItemStatusID.CompItem:
                        {
                            ItemStatusIconFill = compFill;
                            ItemStatusIconData = compGlyph;
                            break;
                        }

                    case (int)Enums.eItemStatusID.ComboDiscountItem:
                        {
                            ItemStatusIconFill = comboDiscountFill;
                            ItemStatusIconData = comboDiscountGlyph;
                            break;
                        }

                    case (int)Enums.eItemStatusID.TimeBasedActive:
                        {
                            ItemStatusIconFill = timeBasedActiveFill;
                            ItemStatusIconData = timeBasedActiveGlyph;
                            break;
                        }

                    case (int)Enums.eItemStatusID.TimeBasedStopped:
                        {
                            ItemStatusIconFill = timeBasedStoppedFill;
                            ItemStatusIconData = timeBasedStoppedGlyph;
                            break;
                        }

                    default:
                        {
                            // An unknown status takes themeFill; if AppThemeDark is "White", the
                            // fill, the line text and each modifier become "White".
                            ItemStatusIconFill = themeFill;
                            ItemStatusIconData = defaultGlyph;
                            break;
                        }
                }
            }
            else
            {
                // Same result as the default case; for example, clearing a HoldItem line changes
                // its colour from "Indigo" back to the AppThemeDark value.
                ItemStatusIconFill = themeFill;
                ItemStatusIconData = defaultGlyph;
            }

            // The line text follows the icon fill, so a status change also changes the colour of
            // the item name on screen.
            ForegroundColor = ItemStatusIconFill;
            // Each modifier is given the parent's colour so a modifier always shows in the same
            // colour as its item. Modifiers added after this runs keep their own colour until the
            // status is set to a different value.
            if (Modifiers != null)
            {
                // The collection must not be added to or removed from while this loop runs, or the
                // enumerator throws and the rest of the setter is skipped.
                foreach (var mod in Modifiers)
                {
                    // Each modifier's own setter raises a notice only if its colour really
                    // changes.
                    mod.ForegroundColor = ItemStatusIconFill;
                }

                // Raised for the collection as a whole so bindings that read through Modifiers
                // refresh; each modifier also raises its own ForegroundColor change.
                OnPropertyChanged(nameof(Modifiers));
            }
            // The field is written only after the colours have been applied, so handlers listening
            // for ForegroundColor or Modifiers still see the old status.
            _itemStatusID = value;
            // Raised last, after the icon, text and modifier notices.
            OnPropertyChanged(nameof(ItemStatusID));
        }
    }

    #region INotifyPropertyChanged Implementation

    /// <summary>
    /// Field-like event; its backing delegate is copied by Clone, so source and clone notify the
    /// same handlers.
    /// </summary>
    public event PropertyChangedEventHandler PropertyChanged;

    /// <summary>
    /// Exceptions thrown by listeners are swallowed so a faulty handler cannot stop a setter from
    /// finishing; the field has already been written by then.
    /// </summary>
    protected virtual void OnPropertyChanged(string PropertyName)
    {
        try
        {
            // One handler that throws stops the rest of the invocation list, so handlers after it
            // in the list miss that notice, while the exception itself is discarded.
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(PropertyName));
        }
        catch (Exception)
        {
        }
    }
    #endregion
}
