/*
 * Holds one payment transaction as a mutable object that tells listeners when any of its
 * properties changes. Every setter compares the incoming value with the stored field, writes it
 * only when they differ, and then raises PropertyChanged through OnPropertyChanged. Assigning an
 * unchanged value leaves both the field and listeners untouched. Properties without an attribute
 * are ordinary persisted columns, while those marked NotMapped are excluded from database mapping
 * and carry display text and screen state. The constructor seeds the gratuity, row GUID and sync
 * flag, so a new instance differs from its field defaults in those three places.
 */
using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// Performs no validation: any value of the declared type is accepted. For the nullable
    /// members, null means "not set", which is distinct from zero or false.
    /// </summary>
    public class Transaction : INotifyPropertyChanged
    {
        /// <summary>
        /// Non-nullable, so it reads 0 until something assigns it.
        /// </summary>
        private int _transactionId;

        private int? _transactionTypeId;

        private int? _ticketId;

        private int? _userId;

        private int? _terminalId;

        private int? _cashDrawerId;

        /// <summary>
        /// Money values are nullable doubles. A null Amount is therefore distinguishable from an
        /// Amount of 0.0.
        /// </summary>
        private double? _amount;

        private double? _gratuityAmount;

        private double? _amountTendered;

        private bool? _void;

        private DateTime? _timeDateStamp;

        private int? _bankCheckNumber;

        private bool? _archived;

        private bool? _drawerReset;

        private int? _extAuthCode;

        private int? _drawerResetId;

        private string? _extendedInfo;

        /// <summary>
        /// The initializer runs before the constructor body. A new instance reports 0.0 here rather
        /// than null, and no change event is raised for this starting value.
        /// </summary>
        private double? _cashDiscount = 0.0;

        private double? _creditCardFees = 0.0;

        /// <summary>
        /// Starts as Guid.Empty but is replaced by a fresh GUID in the constructor.
        /// </summary>
        private Guid _rowGuid;

        private bool? _isSynced;

        /// <summary>
        /// The fields from here down back the NotMapped properties, so their values live only in
        /// memory.
        /// </summary>
        private string? _storeId;

        private string? _merchantId;

        private string? _amountTenderedText;

        private string? _amountText;

        private string? _dateTimeText;

        private string? _drawerResetIdText;

        private string? _gratuityText;

        private string? _orderIdText;

        private string? _stationDrawerText;

        private string? _summaryForegroundColor;

        private string? _transactionIdText;

        private string? _userIdText;

        /// <summary>
        /// The non-nullable bool and int fields below default to false and 0.
        /// </summary>
        private bool _canVoid;

        private string? _cashierName;

        private string? _dateTimeStamp;

        private string? _description;

        private bool _isPreAuth;

        private int _orderId;

        private bool _transactionVoidConfirmVisible;

        private int _voidUserId;

        private string? _xamlPathIcon;

        /// <summary>
        /// Assigns through the property setters rather than the fields. No handler can be attached
        /// yet, so the change checks run but no event reaches anyone.
        /// </summary>
        public Transaction()
        {
            // Moves GratuityAmount from null to 0.0. A new transaction therefore starts with a
            // zero tip rather than an unknown one.
            GratuityAmount = 0.0;
            // Each instance gets its own GUID. Code that loads a stored row and assigns RowGuid
            // replaces it, and that assignment raises an event if a listener is already attached.
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        /// <summary>
        /// Uses plain != on a non-nullable int. For example, setting 7 when the value is already 7
        /// does nothing.
        /// </summary>
        public int TransactionId
        {
            get
            {
                return _transactionId;
            }
            set
            {
                if (_transactionId != value)
                {
                    _transactionId = value;
                    OnPropertyChanged(nameof(TransactionId));
                }
            }
        }

        /// <summary>
        /// Nullable.Equals treats two nulls as equal and null versus a value as unequal. Going from
        /// null to 5 raises the event; going from 5 to 5 does not.
        /// </summary>
        public int? TransactionTypeId
        {
            get
            {
                return _transactionTypeId;
            }
            set
            {
                if (!Nullable.Equals(_transactionTypeId, value))
                {
                    _transactionTypeId = value;
                    OnPropertyChanged(nameof(TransactionTypeId));
                }
            }
        }

        public int? TicketId
        {
            get
            {
                return _ticketId;
            }
            set
            {
                if (!Nullable.Equals(_ticketId, value))
                {
                    _ticketId = value;
                    OnPropertyChanged(nameof(TicketId));
                }
            }
        }

        public int? UserId
        {
            get
            {
                return _userId;
            }
            set
            {
                if (!Nullable.Equals(_userId, value))
                {
                    _userId = value;
                    OnPropertyChanged(nameof(UserId));
                }
            }
        }

        public int? TerminalId
        {
            get
            {
                return _terminalId;
            }
            set
            {
                if (!Nullable.Equals(_terminalId, value))
                {
                    _terminalId = value;
                    OnPropertyChanged(nameof(TerminalId));
                }
            }
        }

        public int? CashDrawerId
        {
            get
            {
                return _cashDrawerId;
            }
            set
            {
                if (!Nullable.Equals(_cashDrawerId, value))
                {
                    _cashDrawerId = value;
                    OnPropertyChanged(nameof(CashDrawerId));
                }
            }
        }

        /// <summary>
        /// With both sides present, Nullable.Equals falls back to double.Equals. That treats NaN as
        /// equal to NaN and 0.0 as equal to -0.0, so those reassignments raise no event.
        /// </summary>
        public double? Amount
        {
            get
            {
                return _amount;
            }
            set
            {
                if (!Nullable.Equals(_amount, value))
                {
                    _amount = value;
                    OnPropertyChanged(nameof(Amount));
                }
            }
        }

        /// <summary>
        /// Starts at 0.0 from the constructor, so only a later assignment to null or another amount
        /// notifies.
        /// </summary>
        public double? GratuityAmount
        {
            get
            {
                return _gratuityAmount;
            }
            set
            {
                if (!Nullable.Equals(_gratuityAmount, value))
                {
                    _gratuityAmount = value;
                    OnPropertyChanged(nameof(GratuityAmount));
                }
            }
        }

        public double? AmountTendered
        {
            get
            {
                return _amountTendered;
            }
            set
            {
                if (!Nullable.Equals(_amountTendered, value))
                {
                    _amountTendered = value;
                    OnPropertyChanged(nameof(AmountTendered));
                }
            }
        }

        /// <summary>
        /// Three states: null, true and false. Listeners see a change when moving between any two
        /// of them.
        /// </summary>
        public bool? Void
        {
            get
            {
                return _void;
            }
            set
            {
                if (!Nullable.Equals(_void, value))
                {
                    _void = value;
                    OnPropertyChanged(nameof(Void));
                }
            }
        }

        /// <summary>
        /// Maps to the SQL Server datetime2 type, which accepts dates back to year 1 and finer
        /// precision than the older datetime type. DateTime equality compares ticks only, so two
        /// values with the same ticks but a different Kind count as unchanged.
        /// </summary>
        [Column(TypeName = "datetime2")]
        public DateTime? TimeDateStamp
        {
            get
            {
                return _timeDateStamp;
            }
            set
            {
                if (!Nullable.Equals(_timeDateStamp, value))
                {
                    _timeDateStamp = value;
                    OnPropertyChanged(nameof(TimeDateStamp));
                }
            }
        }

        public int? BankCheckNumber
        {
            get
            {
                return _bankCheckNumber;
            }
            set
            {
                if (!Nullable.Equals(_bankCheckNumber, value))
                {
                    _bankCheckNumber = value;
                    OnPropertyChanged(nameof(BankCheckNumber));
                }
            }
        }

        public bool? Archived
        {
            get
            {
                return _archived;
            }
            set
            {
                if (!Nullable.Equals(_archived, value))
                {
                    _archived = value;
                    OnPropertyChanged(nameof(Archived));
                }
            }
        }

        public bool? DrawerReset
        {
            get
            {
                return _drawerReset;
            }
            set
            {
                if (!Nullable.Equals(_drawerReset, value))
                {
                    _drawerReset = value;
                    OnPropertyChanged(nameof(DrawerReset));
                }
            }
        }

        public int? ExtAuthCode
        {
            get
            {
                return _extAuthCode;
            }
            set
            {
                if (!Nullable.Equals(_extAuthCode, value))
                {
                    _extAuthCode = value;
                    OnPropertyChanged(nameof(ExtAuthCode));
                }
            }
        }

        public int? DrawerResetId
        {
            get
            {
                return _drawerResetId;
            }
            set
            {
                if (!Nullable.Equals(_drawerResetId, value))
                {
                    _drawerResetId = value;
                    OnPropertyChanged(nameof(DrawerResetId));
                }
            }
        }

        /// <summary>
        /// The static string.Equals compares ordinally and case-sensitively, and treats two nulls
        /// as equal. Changing null to "" raises the event because they are not equal.
        /// </summary>
        public string? ExtendedInfo
        {
            get
            {
                return _extendedInfo;
            }
            set
            {
                if (!string.Equals(_extendedInfo, value))
                {
                    _extendedInfo = value;
                    OnPropertyChanged(nameof(ExtendedInfo));
                }
            }
        }

        /// <summary>
        /// Reads 0.0 on a new instance because of the field initializer, not because of the
        /// constructor.
        /// </summary>
        public double? CashDiscount
        {
            get
            {
                return _cashDiscount;
            }
            set
            {
                if (!Nullable.Equals(_cashDiscount, value))
                {
                    _cashDiscount = value;
                    OnPropertyChanged(nameof(CashDiscount));
                }
            }
        }

        public double? CreditCardFees
        {
            get
            {
                return _creditCardFees;
            }
            set
            {
                if (!Nullable.Equals(_creditCardFees, value))
                {
                    _creditCardFees = value;
                    OnPropertyChanged(nameof(CreditCardFees));
                }
            }
        }

        /// <summary>
        /// Guid is a value type, so != compares all 128 bits directly.
        /// </summary>
        public Guid RowGuid
        {
            get
            {
                return _rowGuid;
            }
            set
            {
                if (_rowGuid != value)
                {
                    _rowGuid = value;
                    OnPropertyChanged(nameof(RowGuid));
                }
            }
        }

        /// <summary>
        /// The constructor sets this to false, so a fresh instance reads as not yet synced rather
        /// than unknown.
        /// </summary>
        public bool? IsSynced
        {
            get
            {
                return _isSynced;
            }
            set
            {
                if (!Nullable.Equals(_isSynced, value))
                {
                    _isSynced = value;
                    OnPropertyChanged(nameof(IsSynced));
                }
            }
        }

        /// <summary>
        /// NotMapped keeps this out of the database mapping. It must be filled in by the code that
        /// creates or loads the object each time.
        /// </summary>
        [NotMapped]
        public string? StoreId
        {
            get
            {
                return _storeId;
            }
            set
            {
                if (!string.Equals(_storeId, value))
                {
                    _storeId = value;
                    OnPropertyChanged(nameof(StoreId));
                }
            }
        }

        [NotMapped]
        public string? MerchantId
        {
            get
            {
                return _merchantId;
            }
            set
            {
                if (!string.Equals(_merchantId, value))
                {
                    _merchantId = value;
                    OnPropertyChanged(nameof(MerchantId));
                }
            }
        }

        /// <summary>
        /// The Text properties hold preformatted strings that nothing here derives from the numeric
        /// ones. For example, setting AmountTendered leaves AmountTenderedText as it was, so both
        /// need to be assigned.
        /// </summary>
        [NotMapped]
        public string? AmountTenderedText
        {
            get
            {
                return _amountTenderedText;
            }
            set
            {
                if (!string.Equals(_amountTenderedText, value))
                {
                    _amountTenderedText = value;
                    OnPropertyChanged(nameof(AmountTenderedText));
                }
            }
        }

        /// <summary>
        /// Kept separately from Amount. A null Amount does not make this null.
        /// </summary>
        [NotMapped]
        public string? AmountText
        {
            get
            {
                return _amountText;
            }
            set
            {
                if (!string.Equals(_amountText, value))
                {
                    _amountText = value;
                    OnPropertyChanged(nameof(AmountText));
                }
            }
        }

        /// <summary>
        /// Independent of TimeDateStamp; the stored date is never formatted into this string here.
        /// </summary>
        [NotMapped]
        public string? DateTimeText
        {
            get
            {
                return _dateTimeText;
            }
            set
            {
                if (!string.Equals(_dateTimeText, value))
                {
                    _dateTimeText = value;
                    OnPropertyChanged(nameof(DateTimeText));
                }
            }
        }

        [NotMapped]
        public string? DrawerResetIdText
        {
            get
            {
                return _drawerResetIdText;
            }
            set
            {
                if (!string.Equals(_drawerResetIdText, value))
                {
                    _drawerResetIdText = value;
                    OnPropertyChanged(nameof(DrawerResetIdText));
                }
            }
        }

        [NotMapped]
        public string? GratuityText
        {
            get
            {
                return _gratuityText;
            }
            set
            {
                if (!string.Equals(_gratuityText, value))
                {
                    _gratuityText = value;
                    OnPropertyChanged(nameof(GratuityText));
                }
            }
        }

        [NotMapped]
        public string? OrderIdText
        {
            get
            {
                return _orderIdText;
            }
            set
            {
                if (!string.Equals(_orderIdText, value))
                {
                    _orderIdText = value;
                    OnPropertyChanged(nameof(OrderIdText));
                }
            }
        }

        [NotMapped]
        public string? StationDrawerText
        {
            get
            {
                return _stationDrawerText;
            }
            set
            {
                if (!string.Equals(_stationDrawerText, value))
                {
                    _stationDrawerText = value;
                    OnPropertyChanged(nameof(StationDrawerText));
                }
            }
        }

        /// <summary>
        /// Held as an unchecked string. Any format a consumer expects is not enforced by this
        /// setter.
        /// </summary>
        [NotMapped]
        public string? SummaryForegroundColor
        {
            get
            {
                return _summaryForegroundColor;
            }
            set
            {
                if (!string.Equals(_summaryForegroundColor, value))
                {
                    _summaryForegroundColor = value;
                    OnPropertyChanged(nameof(SummaryForegroundColor));
                }
            }
        }

        [NotMapped]
        public string? TransactionIdText
        {
            get
            {
                return _transactionIdText;
            }
            set
            {
                if (!string.Equals(_transactionIdText, value))
                {
                    _transactionIdText = value;
                    OnPropertyChanged(nameof(TransactionIdText));
                }
            }
        }

        [NotMapped]
        public string? UserIdText
        {
            get
            {
                return _userIdText;
            }
            set
            {
                if (!string.Equals(_userIdText, value))
                {
                    _userIdText = value;
                    OnPropertyChanged(nameof(UserIdText));
                }
            }
        }

        /// <summary>
        /// Not linked to Void. Setting Void to true does not clear this flag, and this flag does
        /// not change Void.
        /// </summary>
        [NotMapped]
        public bool CanVoid
        {
            get
            {
                return _canVoid;
            }
            set
            {
                if (_canVoid != value)
                {
                    _canVoid = value;
                    OnPropertyChanged(nameof(CanVoid));
                }
            }
        }

        [NotMapped]
        public string? CashierName
        {
            get
            {
                return _cashierName;
            }
            set
            {
                if (!string.Equals(_cashierName, value))
                {
                    _cashierName = value;
                    OnPropertyChanged(nameof(CashierName));
                }
            }
        }

        /// <summary>
        /// A string that exists alongside the DateTime? TimeDateStamp. Changing one never updates
        /// the other.
        /// </summary>
        [NotMapped]
        public string? DateTimeStamp
        {
            get
            {
                return _dateTimeStamp;
            }
            set
            {
                if (!string.Equals(_dateTimeStamp, value))
                {
                    _dateTimeStamp = value;
                    OnPropertyChanged(nameof(DateTimeStamp));
                }
            }
        }

        [NotMapped]
        public string? Description
        {
            get
            {
                return _description;
            }
            set
            {
                if (!string.Equals(_description, value))
                {
                    _description = value;
                    OnPropertyChanged(nameof(Description));
                }
            }
        }

        /// <summary>
        /// A non-nullable bool, so it cannot express "unknown" the way the persisted bool? fields
        /// can.
        /// </summary>
        [NotMapped]
        public bool IsPreAuth
        {
            get
            {
                return _isPreAuth;
            }
            set
            {
                if (_isPreAuth != value)
                {
                    _isPreAuth = value;
                    OnPropertyChanged(nameof(IsPreAuth));
                }
            }
        }

        /// <summary>
        /// Not mapped and separate from both TicketId and OrderIdText. It reads 0 until assigned.
        /// </summary>
        [NotMapped]
        public int OrderId
        {
            get
            {
                return _orderId;
            }
            set
            {
                if (_orderId != value)
                {
                    _orderId = value;
                    OnPropertyChanged(nameof(OrderId));
                }
            }
        }

        /// <summary>
        /// Pure screen state with no effect on Void or CanVoid.
        /// </summary>
        [NotMapped]
        public bool TransactionVoidConfirmVisible
        {
            get
            {
                return _transactionVoidConfirmVisible;
            }
            set
            {
                if (_transactionVoidConfirmVisible != value)
                {
                    _transactionVoidConfirmVisible = value;
                    OnPropertyChanged(nameof(TransactionVoidConfirmVisible));
                }
            }
        }

        /// <summary>
        /// A non-nullable int kept only in memory, unlike the nullable persisted UserId. It reads 0
        /// until assigned.
        /// </summary>
        [NotMapped]
        public int VoidUserId
        {
            get
            {
                return _voidUserId;
            }
            set
            {
                if (_voidUserId != value)
                {
                    _voidUserId = value;
                    OnPropertyChanged(nameof(VoidUserId));
                }
            }
        }

        [NotMapped]
        public string? XamlPathIcon
        {
            get
            {
                return _xamlPathIcon;
            }
            set
            {
                if (!string.Equals(_xamlPathIcon, value))
                {
                    _xamlPathIcon = value;
                    OnPropertyChanged(nameof(XamlPathIcon));
                }
            }
        }

        /// <summary>
        /// Raised once per effective property change, carrying the property's name as produced by
        /// nameof.
        /// </summary>
        public event PropertyChangedEventHandler? PropertyChanged;

        /// <summary>
        /// Allocates a new PropertyChangedEventArgs for each call and forwards it to the overload
        /// below.
        /// </summary>
        protected void OnPropertyChanged(string propertyName)
        {
            OnPropertyChanged(new PropertyChangedEventArgs(propertyName));
        }

        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            // Copies the delegate to a local first. If another thread removes the last handler
            // between the null check and the call, the invocation still uses a non-null delegate.
            PropertyChangedEventHandler? handler = PropertyChanged;
            if (handler != null)
            {
                // Handlers run synchronously on the setter's thread, after the field has been
                // written. A handler that reads the property back therefore sees the new value.
                handler(this, eventArgs);
            }
        }
    }
}
