/*
 * Holds a set of request fields as a mutable object that raises change notifications, so a bound
 * view or any other listener can react when a value is assigned. Every setter follows the same
 * steps: compare the incoming value with the backing field, return early if they are equal, store
 * the value, then call OnPropertyChanged with the property's name as a string literal. Strings are
 * compared by ordinal equality, numbers and flags by ==, and the device property by static object
 * Equals. Nothing here validates, converts or relates values to one another, so amounts, ports and
 * identifiers stay as whatever text the caller supplies.
 */
using System.ComponentModel;


namespace LormeTia
{
    /// <summary>
    /// There is no constructor logic, so a new object starts with every string field empty except
    /// GratuitySuggestionsTag (null), the device null, every int at 0 and every bool false.
    /// Assigning those same defaults afterwards raises no event.
    /// </summary>
    public class DatacapRequest : INotifyPropertyChanged
    {
        /// <summary>
        /// Plain backing field; writing it directly skips the notification, so code inside the
        /// class must go through the property whenever listeners need to hear about the change.
        /// </summary>
        private int _newCCTransactionId;
        public int NewCCTransactionId
        {
            get { return _newCCTransactionId; }
            set
            {
                // Integer comparison: assigning 0 to a fresh instance, or re-assigning the current
                // number, returns here without raising the event.
                if (_newCCTransactionId == value) return;
                _newCCTransactionId = value;
                // The name passed here must match the property name character for character. A
                // binding listening for NewCCTransactionId ignores notifications carrying any
                // other string, so renaming the property means updating this literal too; the same
                // holds for every setter below.
                OnPropertyChanged("NewCCTransactionId");
            }
        }

        /// <summary>
        /// Starts as an empty string rather than null, so reading it before any assignment gives ""
        /// and setting it to "" is a no-op.
        /// </summary>
        private string? _accountAccNo = string.Empty;
        public string? AccountAccNo
        {
            get
            {
                return _accountAccNo;
            }

            set
            {
                // Ordinal comparison is case-sensitive and culture-independent: changing "abc" to
                // "ABC" counts as a change and notifies, while null to null returns here. null and
                // "" are not equal, so clearing with null after the empty default does raise the
                // event.
                if (string.Equals(_accountAccNo, value, System.StringComparison.Ordinal))
                    return;
                // The field is written before notifying so handlers that read AccountAccNo inside
                // PropertyChanged already see the new value; swapping these two lines would hand
                // them the old one.
                _accountAccNo = value;
                OnPropertyChanged("AccountAccNo");
            }
        }

        private string? _acqRefData = string.Empty;
        public string? AcqRefData
        {
            get { return _acqRefData; }
            set
            {
                if (string.Equals(_acqRefData, value, System.StringComparison.Ordinal)) return;
                _acqRefData = value;
                OnPropertyChanged("AcqRefData");
            }
        }

        private string? _amountAuthorize = string.Empty;
        public string? AmountAuthorize
        {
            get { return _amountAuthorize; }
            set
            {
                // Amounts are stored as text and compared ordinally, not numerically: changing
                // "10.00" to "10.0" notifies even though the figure is the same, and a value such
                // as "abc" is accepted without complaint.
                if (string.Equals(_amountAuthorize, value, System.StringComparison.Ordinal)) return;
                _amountAuthorize = value;
                OnPropertyChanged("AmountAuthorize");
            }
        }

        private string? _amountGratuity = string.Empty;
        public string? AmountGratuity
        {
            get { return _amountGratuity; }
            set
            {
                if (string.Equals(_amountGratuity, value, System.StringComparison.Ordinal)) return;
                _amountGratuity = value;
                OnPropertyChanged("AmountGratuity");
            }
        }

        private string? _amountPurchase = string.Empty;
        public string? AmountPurchase
        {
            get { return _amountPurchase; }
            set
            {
                if (string.Equals(_amountPurchase, value, System.StringComparison.Ordinal)) return;
                _amountPurchase = value;
                OnPropertyChanged("AmountPurchase");
            }
        }

        private string? _amountTax = string.Empty;
        public string? AmountTax
        {
            get { return _amountTax; }
            set
            {
                if (string.Equals(_amountTax, value, System.StringComparison.Ordinal)) return;
                _amountTax = value;
                OnPropertyChanged("AmountTax");
            }
        }

        private string? _authCode = string.Empty;
        public string? AuthCode
        {
            get { return _authCode; }
            set
            {
                if (string.Equals(_authCode, value, System.StringComparison.Ordinal)) return;
                _authCode = value;
                OnPropertyChanged("AuthCode");
            }
        }

        private string? _avsAddress = string.Empty;
        public string? AVSAddress
        {
            get { return _avsAddress; }
            set
            {
                if (string.Equals(_avsAddress, value, System.StringComparison.Ordinal)) return;
                _avsAddress = value;
                OnPropertyChanged("AVSAddress");
            }
        }

        private string? _avsZip = string.Empty;
        public string? AVSZip
        {
            get { return _avsZip; }
            set
            {
                if (string.Equals(_avsZip, value, System.StringComparison.Ordinal)) return;
                _avsZip = value;
                OnPropertyChanged("AVSZip");
            }
        }

        private int _barTabId;
        public int BarTabId
        {
            get { return _barTabId; }
            set
            {
                if (_barTabId == value) return;
                _barTabId = value;
                OnPropertyChanged("BarTabId");
            }
        }

        private string? _cardType = string.Empty;
        public string? CardType
        {
            get { return _cardType; }
            set
            {
                if (string.Equals(_cardType, value, System.StringComparison.Ordinal)) return;
                _cardType = value;
                OnPropertyChanged("CardType");
            }
        }

        private string? _comPort = string.Empty;
        public string? ComPort
        {
            get { return _comPort; }
            set
            {
                if (string.Equals(_comPort, value, System.StringComparison.Ordinal)) return;
                _comPort = value;
                OnPropertyChanged("ComPort");
            }
        }

        private string? _cvvData = string.Empty;
        public string? CVVData
        {
            get { return _cvvData; }
            set
            {
                if (string.Equals(_cvvData, value, System.StringComparison.Ordinal)) return;
                _cvvData = value;
                OnPropertyChanged("CVVData");
            }
        }

        private string? _duplicate = string.Empty;
        public string? Duplicate
        {
            get { return _duplicate; }
            set
            {
                if (string.Equals(_duplicate, value, System.StringComparison.Ordinal)) return;
                _duplicate = value;
                OnPropertyChanged("Duplicate");
            }
        }

        private string? _invoiceNo = string.Empty;
        public string? InvoiceNo
        {
            get { return _invoiceNo; }
            set
            {
                if (string.Equals(_invoiceNo, value, System.StringComparison.Ordinal)) return;
                _invoiceNo = value;
                OnPropertyChanged("InvoiceNo");
            }
        }

        private string? _ipAddress = string.Empty;
        public string? IpAddress
        {
            get { return _ipAddress; }
            set
            {
                if (string.Equals(_ipAddress, value, System.StringComparison.Ordinal)) return;
                _ipAddress = value;
                OnPropertyChanged("IpAddress");
            }
        }

        /// <summary>
        /// The port is kept as a string, so "0100" and "100" are different values to the
        /// comparison, and each assignment between them notifies.
        /// </summary>
        private string? _ipPort = string.Empty;
        public string? IpPort
        {
            get { return _ipPort; }
            set
            {
                if (string.Equals(_ipPort, value, System.StringComparison.Ordinal)) return;
                _ipPort = value;
                OnPropertyChanged("IpPort");
            }
        }

        /// <summary>
        /// IsBarTab and BarTabId are independent fields; setting one neither changes nor checks the
        /// other.
        /// </summary>
        private bool _isBarTab;
        public bool IsBarTab
        {
            get { return _isBarTab; }
            set
            {
                // Only an actual flip notifies: assigning true twice raises one event, and
                // assigning false to a new instance raises none.
                if (_isBarTab == value) return;
                _isBarTab = value;
                OnPropertyChanged("IsBarTab");
            }
        }

        private bool _isSwiped;
        public bool IsSwiped
        {
            get { return _isSwiped; }
            set
            {
                if (_isSwiped == value) return;
                _isSwiped = value;
                OnPropertyChanged("IsSwiped");
            }
        }

        private bool _isZeroAuthSale;
        public bool IsZeroAuthSale
        {
            get { return _isZeroAuthSale; }
            set
            {
                if (_isZeroAuthSale == value) return;
                _isZeroAuthSale = value;
                OnPropertyChanged("IsZeroAuthSale");
            }
        }

        private string? _merchantId = string.Empty;
        public string? MerchantId
        {
            get { return _merchantId; }
            set
            {
                if (string.Equals(_merchantId, value, System.StringComparison.Ordinal)) return;
                _merchantId = value;
                OnPropertyChanged("MerchantId");
            }
        }

        private string? _operatorId = string.Empty;
        public string? OperatorID
        {
            get { return _operatorId; }
            set
            {
                if (string.Equals(_operatorId, value, System.StringComparison.Ordinal)) return;
                _operatorId = value;
                OnPropertyChanged("OperatorID");
            }
        }

        private string? _originalCardMember = string.Empty;
        public string? OriginalCardMember
        {
            get { return _originalCardMember; }
            set
            {
                if (string.Equals(_originalCardMember, value, System.StringComparison.Ordinal)) return;
                _originalCardMember = value;
                OnPropertyChanged("OriginalCardMember");
            }
        }

        /// <summary>
        /// This flag and OriginalCommercialCardType are stored separately; setting the flag does
        /// not clear or fill in the type text.
        /// </summary>
        private bool _originalCommercialCard;
        public bool OriginalCommercialCard
        {
            get { return _originalCommercialCard; }
            set
            {
                if (_originalCommercialCard == value) return;
                _originalCommercialCard = value;
                OnPropertyChanged("OriginalCommercialCard");
            }
        }

        private string? _originalCommercialCardType = string.Empty;
        public string? OriginalCommercialCardType
        {
            get { return _originalCommercialCardType; }
            set
            {
                if (string.Equals(_originalCommercialCardType, value, System.StringComparison.Ordinal)) return;
                _originalCommercialCardType = value;
                OnPropertyChanged("OriginalCommercialCardType");
            }
        }

        private string? _originalCustomerCode = string.Empty;
        public string? OriginalCustomerCode
        {
            get { return _originalCustomerCode; }
            set
            {
                if (string.Equals(_originalCustomerCode, value, System.StringComparison.Ordinal)) return;
                _originalCustomerCode = value;
                OnPropertyChanged("OriginalCustomerCode");
            }
        }

        /// <summary>
        /// OriginalTransactionId and NewCCTransactionId are kept apart; assigning one leaves the
        /// other untouched and raises only its own notification.
        /// </summary>
        private int _originalTransactionId;
        public int OriginalTransactionId
        {
            get { return _originalTransactionId; }
            set
            {
                if (_originalTransactionId == value) return;
                _originalTransactionId = value;
                OnPropertyChanged("OriginalTransactionId");
            }
        }

        private string? _partialAuth = string.Empty;
        public string? PartialAuth
        {
            get { return _partialAuth; }
            set
            {
                if (string.Equals(_partialAuth, value, System.StringComparison.Ordinal)) return;
                _partialAuth = value;
                OnPropertyChanged("PartialAuth");
            }
        }

        private string? _processData = string.Empty;
        public string? ProcessData
        {
            get { return _processData; }
            set
            {
                if (string.Equals(_processData, value, System.StringComparison.Ordinal)) return;
                _processData = value;
                OnPropertyChanged("ProcessData");
            }
        }

        private string? _recordNumber = string.Empty;
        public string? RecordNumber
        {
            get { return _recordNumber; }
            set
            {
                if (string.Equals(_recordNumber, value, System.StringComparison.Ordinal)) return;
                _recordNumber = value;
                OnPropertyChanged("RecordNumber");
            }
        }

        private string? _refNo = string.Empty;
        public string? RefNo
        {
            get { return _refNo; }
            set
            {
                if (string.Equals(_refNo, value, System.StringComparison.Ordinal)) return;
                _refNo = value;
                OnPropertyChanged("RefNo");
            }
        }

        /// <summary>
        /// Storing a value here only records the flag and raises the event; any reload happens in
        /// code that listens for the change or reads the flag later.
        /// </summary>
        private bool _reloadOrdersList;
        public bool ReloadOrdersList
        {
            get { return _reloadOrdersList; }
            set
            {
                if (_reloadOrdersList == value) return;
                _reloadOrdersList = value;
                OnPropertyChanged("ReloadOrdersList");
            }
        }

        private string? _secureDevice = string.Empty;
        public string? SecureDevice
        {
            get { return _secureDevice; }
            set
            {
                if (string.Equals(_secureDevice, value, System.StringComparison.Ordinal)) return;
                _secureDevice = value;
                OnPropertyChanged("SecureDevice");
            }
        }

        private string? _sequenceNo = string.Empty;
        public string? SequenceNo
        {
            get { return _sequenceNo; }
            set
            {
                if (string.Equals(_sequenceNo, value, System.StringComparison.Ordinal)) return;
                _sequenceNo = value;
                OnPropertyChanged("SequenceNo");
            }
        }

        private string? _shiftId = string.Empty;
        public string? ShiftId
        {
            get { return _shiftId; }
            set
            {
                if (string.Equals(_shiftId, value, System.StringComparison.Ordinal)) return;
                _shiftId = value;
                OnPropertyChanged("ShiftId");
            }
        }

        private string? _signature = string.Empty;
        public string? Signature
        {
            get { return _signature; }
            set
            {
                if (string.Equals(_signature, value, System.StringComparison.Ordinal)) return;
                _signature = value;
                OnPropertyChanged("Signature");
            }
        }

        private string? _terminalId = string.Empty;
        public string? TerminalId
        {
            get { return _terminalId; }
            set
            {
                if (string.Equals(_terminalId, value, System.StringComparison.Ordinal)) return;
                _terminalId = value;
                OnPropertyChanged("TerminalId");
            }
        }

        private string? _terminalName = string.Empty;
        public string? TerminalName
        {
            get { return _terminalName; }
            set
            {
                if (string.Equals(_terminalName, value, System.StringComparison.Ordinal)) return;
                _terminalName = value;
                OnPropertyChanged("TerminalName");
            }
        }

        private string? _tranCode = string.Empty;
        public string? TranCode
        {
            get { return _tranCode; }
            set
            {
                if (string.Equals(_tranCode, value, System.StringComparison.Ordinal)) return;
                _tranCode = value;
                OnPropertyChanged("TranCode");
            }
        }

        private string? _tranInfoCustomerCode = string.Empty;
        public string? TranInfoCustomerCode
        {
            get { return _tranInfoCustomerCode; }
            set
            {
                if (string.Equals(_tranInfoCustomerCode, value, System.StringComparison.Ordinal)) return;
                _tranInfoCustomerCode = value;
                OnPropertyChanged("TranInfoCustomerCode");
            }
        }

        private string? _tranType = string.Empty;
        public string? TranType
        {
            get { return _tranType; }
            set
            {
                if (string.Equals(_tranType, value, System.StringComparison.Ordinal)) return;
                _tranType = value;
                OnPropertyChanged("TranType");
            }
        }

        /// <summary>
        /// The whole request text is held in one string. The ordinal comparison checks length
        /// first, so a value of different length exits quickly, while an equal-length value can be
        /// scanned in full before the setter decides.
        /// </summary>
        private string? _xmlRequest = string.Empty;
        public string? XMLRequest
        {
            get { return _xmlRequest; }
            set
            {
                if (string.Equals(_xmlRequest, value, System.StringComparison.Ordinal)) return;
                _xmlRequest = value;
                OnPropertyChanged("XMLRequest");
            }
        }

        /// <summary>
        /// Assigning a response identical to the current one raises no event, so a listener waiting
        /// for a new response is not woken by a repeat of the same text.
        /// </summary>
        private string? _xmlResponse = string.Empty;
        public string? XMLResponse
        {
            get { return _xmlResponse; }
            set
            {
                if (string.Equals(_xmlResponse, value, System.StringComparison.Ordinal)) return;
                _xmlResponse = value;
                OnPropertyChanged("XMLResponse");
            }
        }

        private string? _userFullName = string.Empty;
        public string? UserFullName
        {
            get { return _userFullName; }
            set
            {
                if (string.Equals(_userFullName, value, System.StringComparison.Ordinal)) return;
                _userFullName = value;
                OnPropertyChanged("UserFullName");
            }
        }

        /// <summary>
        /// Starts null through default; reading it before assignment yields null, so callers have
        /// to check before using it.
        /// </summary>
        private DCDirectDevice? _dcDirectDevice = default;
        public DCDirectDevice? DCDirectDevice
        {
            get { return _dcDirectDevice; }
            set
            {
                // Static object.Equals treats two nulls as equal and a single null as unequal,
                // then defers to the device type's own Equals. Without an override on that type
                // this is reference identity, so assigning a different instance with identical
                // contents still notifies.
                if (Equals(_dcDirectDevice, value)) return;
                _dcDirectDevice = value;
                OnPropertyChanged("DCDirectDevice");
            }
        }

        private string? _posPackageId = string.Empty;
        public string? PosPackageId
        {
            get { return _posPackageId; }
            set
            {
                if (string.Equals(_posPackageId, value, System.StringComparison.Ordinal)) return;
                _posPackageId = value;
                OnPropertyChanged("PosPackageId");
            }
        }

        /// <summary>
        /// Unlike the other string fields this one has no initializer and starts null, so assigning
        /// "" to a fresh instance counts as a change and raises the event, whereas assigning null
        /// does not.
        /// </summary>
        private string? _gratuitySuggestionsTag;
        public string? GratuitySuggestionsTag
        {
            get { return _gratuitySuggestionsTag; }
            set
            {
                if (string.Equals(_gratuitySuggestionsTag, value, System.StringComparison.Ordinal)) return;
                _gratuitySuggestionsTag = value;
                OnPropertyChanged("GratuitySuggestionsTag");
            }
        }

        /// <summary>
        /// The event holds its subscribers, so a listener stays reachable for as long as this
        /// object does unless it unsubscribes.
        /// </summary>
        public event PropertyChangedEventHandler? PropertyChanged;
        /// <summary>
        /// Protected and virtual, so a derived class can intercept or extend every notification,
        /// since all setters funnel through here after storing their value. The argument is passed
        /// through unchanged; listeners by convention read a null or empty name as all properties
        /// having changed.
        /// </summary>
        protected virtual void OnPropertyChanged(string? PropertyName)
        {
            // The null-conditional invoke reads the delegate once, so with no subscribers nothing
            // is called, and an unsubscribe racing with this line cannot cause a null dereference.
            // Handlers run synchronously on the setter's thread, and an exception from one
            // propagates out of the setter after the field has already been updated.
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(PropertyName));
        }
    }
}
