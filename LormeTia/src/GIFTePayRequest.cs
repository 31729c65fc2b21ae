/*
 * Holds the fields of one GIFTePay request as bindable properties. Each setter compares the
 * incoming value with its backing field. Only when they differ does it store the value and call
 * OnPropertyChanged with the property's name, which raises PropertyChanged for any subscriber.
 * String properties start as empty strings and compare ordinally; int and bool ones start at 0 and
 * false. No property checks or converts its value, and nothing here ties one property to another,
 * so amounts, ports and identifiers stay exactly as the caller passed them.
 */
using System.ComponentModel;

namespace LormeTia
{
    /// <summary>
    /// Implementing INotifyPropertyChanged lets data-binding code and other listeners react to each
    /// changed property by name. An instance carries no logic beyond storing values and announcing
    /// changes.
    /// </summary>
    public class GIFTePayRequest : INotifyPropertyChanged
    {
        #region Fields

        /// <summary>
        /// Every string field starts as string.Empty rather than null, so a fresh request returns
        /// empty text from each string getter until a caller assigns something else.
        /// </summary>
        private string _accountAccNo = string.Empty;

        private string _acqRefData = string.Empty;

        private string _amountAuthorize = string.Empty;

        private string _amountGratuity = string.Empty;

        private string _amountPurchase = string.Empty;

        private string _amountTax = string.Empty;

        private string _authCode = string.Empty;

        private string _avsAddress = string.Empty;

        private string _avsZip = string.Empty;

        /// <summary>
        /// Int fields like this one have no initializer and start at 0, so assigning 0 to a fresh
        /// instance matches the field and raises no event.
        /// </summary>
        private int _barTabId;

        private string _cardType = string.Empty;

        private string _comPort = string.Empty;

        private string _cvvData = string.Empty;

        private string _duplicate = string.Empty;

        private string _invoiceNo = string.Empty;

        private string _ipAddress = string.Empty;

        private string _ipPort = string.Empty;

        /// <summary>
        /// Bool fields start false, so setting false on a new instance changes nothing and sends no
        /// notification.
        /// </summary>
        private bool _isBarTab;

        private bool _isSwiped;

        private string _merchantId = string.Empty;

        private int _newCCTransactionId;

        private string _operatorID = string.Empty;

        private string _originalCardMember = string.Empty;

        private bool _originalCommercialCard;

        private string _originalCommercialCardType = string.Empty;

        private string _originalCustomerCode = string.Empty;

        private int _originalTransactionId;

        private string _partialAuth = string.Empty;

        private string _recordNumber = string.Empty;

        private string _refNo = string.Empty;

        private bool _reloadOrdersList;

        private string _secureDevice = string.Empty;

        private string _sequenceNo = string.Empty;

        private string _shiftId = string.Empty;

        private string _signature = string.Empty;

        private string _terminalId = string.Empty;

        private string _terminalName = string.Empty;

        /// <summary>
        /// With no initializer this starts at the enum's default, the underlying value 0.
        /// </summary>
        private Enums.eGIFTePayTranCode _tranCode;

        private string _tranInfoCustomerCode = string.Empty;

        private string _tranType = string.Empty;

        #endregion Fields

        #region Events

        /// <summary>
        /// Raised only after a setter has stored a different value. Handlers can read the new value
        /// back from the sender because the field is written before the event fires.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        #endregion Events

        #region Methods

        /// <summary>
        /// Protected virtual so a subclass can add behavior around the notification. Each setter
        /// passes its own property name as a literal string, and that text must match the property
        /// name exactly for name-based listeners to pick it up.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            // With no handler attached the event field is null, and the method returns without
            // raising anything.
            if (PropertyChanged != null)
            {
                // Passes this instance as sender and the name unchanged, so listeners keyed on a
                // property name compare against exactly that text.
                PropertyChanged(this, new PropertyChangedEventArgs(PropertyName));
            }
        }

        #endregion Methods

        #region Properties

        /// <summary>
        /// Like every string property here, the setter treats null as an ordinary value. Assigning
        /// null over the initial empty string counts as a change, so null is stored, the event
        /// fires, and the getter returns null afterwards.
        /// </summary>
        public string AccountAccNo
        {
            get
            {
                return _accountAccNo;
            }

            set
            {
                // Ordinal comparison looks at raw characters with no case or culture folding.
                // Changing "abc" to "ABC" counts as a change and raises the event, while assigning
                // the same text again returns here.
                if (string.Equals(_accountAccNo, value, System.StringComparison.Ordinal))
                {
                    // Returning before the write keeps the field untouched and suppresses the
                    // event, so a listener that writes the same value back does not trigger
                    // another notification.
                    return;
                }
                else
                {
                    // The field is written before the notification, so handlers already see the
                    // new value.
                    _accountAccNo = value;
                    OnPropertyChanged("AccountAccNo");
                }
            }
        }

        /// <summary>
        /// Stored verbatim with no trimming or length check, so " x" and "x" are two distinct
        /// values and switching between them notifies each time.
        /// </summary>
        public string AcqRefData
        {
            get
            {
                return _acqRefData;
            }

            set
            {
                if (string.Equals(_acqRefData, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _acqRefData = value;
                    OnPropertyChanged("AcqRefData");
                }
            }
        }

        /// <summary>
        /// Amounts are held as text, so equality is textual. Replacing "5.00" with "5.0" raises a
        /// change even though the numbers are equal, and no number format is enforced.
        /// </summary>
        public string AmountAuthorize
        {
            get
            {
                return _amountAuthorize;
            }

            set
            {
                if (string.Equals(_amountAuthorize, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _amountAuthorize = value;
                    OnPropertyChanged("AmountAuthorize");
                }
            }
        }

        /// <summary>
        /// Independent of the other amount properties: setting it does not recompute
        /// AmountAuthorize, AmountPurchase or AmountTax, nor raise their notifications.
        /// </summary>
        public string AmountGratuity
        {
            get
            {
                return _amountGratuity;
            }

            set
            {
                if (string.Equals(_amountGratuity, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _amountGratuity = value;
                    OnPropertyChanged("AmountGratuity");
                }
            }
        }

        /// <summary>
        /// Empty by default, so a request read before any assignment yields an empty string rather
        /// than "0".
        /// </summary>
        public string AmountPurchase
        {
            get
            {
                return _amountPurchase;
            }

            set
            {
                if (string.Equals(_amountPurchase, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _amountPurchase = value;
                    OnPropertyChanged("AmountPurchase");
                }
            }
        }

        /// <summary>
        /// Accepts any string, including non-numeric text, without error, the same as the other
        /// amount properties.
        /// </summary>
        public string AmountTax
        {
            get
            {
                return _amountTax;
            }

            set
            {
                if (string.Equals(_amountTax, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _amountTax = value;
                    OnPropertyChanged("AmountTax");
                }
            }
        }

        /// <summary>
        /// Kept as whatever text the caller assigns. A later assignment of different text replaces
        /// it and notifies under "AuthCode".
        /// </summary>
        public string AuthCode
        {
            get
            {
                return _authCode;
            }

            set
            {
                if (string.Equals(_authCode, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _authCode = value;
                    OnPropertyChanged("AuthCode");
                }
            }
        }

        /// <summary>
        /// Notifies under the name "AVSAddress", matching the property's capitalisation rather than
        /// the field's; listeners must look for that spelling.
        /// </summary>
        public string AVSAddress
        {
            get
            {
                return _avsAddress;
            }

            set
            {
                if (string.Equals(_avsAddress, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _avsAddress = value;
                    OnPropertyChanged("AVSAddress");
                }
            }
        }

        /// <summary>
        /// Kept as text, so a value such as "02134" keeps its leading zero, which a numeric type
        /// would drop.
        /// </summary>
        public string AVSZip
        {
            get
            {
                return _avsZip;
            }

            set
            {
                if (string.Equals(_avsZip, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _avsZip = value;
                    OnPropertyChanged("AVSZip");
                }
            }
        }

        /// <summary>
        /// Integer properties compare with ==, so only a numeric change notifies. Going from 0 to 7
        /// raises one event, and setting 7 again raises none.
        /// </summary>
        public int BarTabId
        {
            get
            {
                return _barTabId;
            }

            set
            {
                if (_barTabId == value)
                {
                    return;
                }
                else
                {
                    // Any int is accepted, including negatives, since there is no range check
                    // before the write.
                    _barTabId = value;
                    OnPropertyChanged("BarTabId");
                }
            }
        }

        /// <summary>
        /// Empty by default; nothing in this class attaches meaning to any particular value.
        /// </summary>
        public string CardType
        {
            get
            {
                return _cardType;
            }

            set
            {
                if (string.Equals(_cardType, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _cardType = value;
                    OnPropertyChanged("CardType");
                }
            }
        }

        /// <summary>
        /// Held as text alongside IpAddress and IpPort; none of the three is validated or parsed
        /// here.
        /// </summary>
        public string ComPort
        {
            get
            {
                return _comPort;
            }

            set
            {
                if (string.Equals(_comPort, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _comPort = value;
                    OnPropertyChanged("ComPort");
                }
            }
        }

        /// <summary>
        /// The public getter returns the text exactly as stored; the class neither masks nor clears
        /// it.
        /// </summary>
        public string CVVData
        {
            get
            {
                return _cvvData;
            }

            set
            {
                if (string.Equals(_cvvData, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _cvvData = value;
                    OnPropertyChanged("CVVData");
                }
            }
        }

        /// <summary>
        /// Held as a string, so callers set and compare text; no boolean conversion takes place
        /// here.
        /// </summary>
        public string Duplicate
        {
            get
            {
                return _duplicate;
            }

            set
            {
                if (string.Equals(_duplicate, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _duplicate = value;
                    OnPropertyChanged("Duplicate");
                }
            }
        }

        /// <summary>
        /// Compared and stored as text, so "0012" and "12" count as different invoice values.
        /// </summary>
        public string InvoiceNo
        {
            get
            {
                return _invoiceNo;
            }

            set
            {
                if (string.Equals(_invoiceNo, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _invoiceNo = value;
                    OnPropertyChanged("InvoiceNo");
                }
            }
        }

        /// <summary>
        /// Not parsed into an address object, so malformed text is stored and notified just like a
        /// well-formed one.
        /// </summary>
        public string IpAddress
        {
            get
            {
                return _ipAddress;
            }

            set
            {
                if (string.Equals(_ipAddress, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _ipAddress = value;
                    OnPropertyChanged("IpAddress");
                }
            }
        }

        /// <summary>
        /// A port kept as text, for example "9000". A caller that needs a number must parse it.
        /// </summary>
        public string IpPort
        {
            get
            {
                return _ipPort;
            }

            set
            {
                if (string.Equals(_ipPort, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _ipPort = value;
                    OnPropertyChanged("IpPort");
                }
            }
        }

        /// <summary>
        /// Not linked to BarTabId: setting this to false leaves BarTabId unchanged and raises only
        /// this property's notification.
        /// </summary>
        public bool IsBarTab
        {
            get
            {
                return _isBarTab;
            }

            set
            {
                if (_isBarTab == value)
                {
                    return;
                }
                else
                {
                    _isBarTab = value;
                    OnPropertyChanged("IsBarTab");
                }
            }
        }

        /// <summary>
        /// Notifies only on an actual flip from true to false or from false to true.
        /// </summary>
        public bool IsSwiped
        {
            get
            {
                return _isSwiped;
            }

            set
            {
                if (_isSwiped == value)
                {
                    return;
                }
                else
                {
                    _isSwiped = value;
                    OnPropertyChanged("IsSwiped");
                }
            }
        }

        /// <summary>
        /// Ordinal comparison means a value differing only in letter case from the current one is
        /// stored and announced as a change.
        /// </summary>
        public string MerchantId
        {
            get
            {
                return _merchantId;
            }

            set
            {
                if (string.Equals(_merchantId, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _merchantId = value;
                    OnPropertyChanged("MerchantId");
                }
            }
        }

        /// <summary>
        /// Accepts any int, including 0 and negatives. It is not compared with or linked to
        /// OriginalTransactionId.
        /// </summary>
        public int NewCCTransactionId
        {
            get
            {
                return _newCCTransactionId;
            }

            set
            {
                if (_newCCTransactionId == value)
                {
                    return;
                }
                else
                {
                    _newCCTransactionId = value;
                    OnPropertyChanged("NewCCTransactionId");
                }
            }
        }

        /// <summary>
        /// The notification name keeps the capital "ID", unlike MerchantId and TerminalId, so
        /// listeners must match each spelling exactly.
        /// </summary>
        public string OperatorID
        {
            get
            {
                return _operatorID;
            }

            set
            {
                if (string.Equals(_operatorID, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _operatorID = value;
                    OnPropertyChanged("OperatorID");
                }
            }
        }

        /// <summary>
        /// One of several Original* properties; each is stored and notified on its own, with no
        /// shared update among them.
        /// </summary>
        public string OriginalCardMember
        {
            get
            {
                return _originalCardMember;
            }

            set
            {
                if (string.Equals(_originalCardMember, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _originalCardMember = value;
                    OnPropertyChanged("OriginalCardMember");
                }
            }
        }

        /// <summary>
        /// Separate from OriginalCommercialCardType: changing one never raises the other's event or
        /// alters its value.
        /// </summary>
        public bool OriginalCommercialCard
        {
            get
            {
                return _originalCommercialCard;
            }

            set
            {
                if (_originalCommercialCard == value)
                {
                    return;
                }
                else
                {
                    _originalCommercialCard = value;
                    OnPropertyChanged("OriginalCommercialCard");
                }
            }
        }

        public string OriginalCommercialCardType
        {
            get
            {
                return _originalCommercialCardType;
            }

            set
            {
                if (string.Equals(_originalCommercialCardType, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _originalCommercialCardType = value;
                    OnPropertyChanged("OriginalCommercialCardType");
                }
            }
        }

        /// <summary>
        /// Separate from TranInfoCustomerCode; neither value is copied into the other here.
        /// </summary>
        public string OriginalCustomerCode
        {
            get
            {
                return _originalCustomerCode;
            }

            set
            {
                if (string.Equals(_originalCustomerCode, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _originalCustomerCode = value;
                    OnPropertyChanged("OriginalCustomerCode");
                }
            }
        }

        /// <summary>
        /// Defaults to 0 like the other int properties, and assigning 0 to a fresh instance sends
        /// no notification.
        /// </summary>
        public int OriginalTransactionId
        {
            get
            {
                return _originalTransactionId;
            }

            set
            {
                if (_originalTransactionId == value)
                {
                    return;
                }
                else
                {
                    _originalTransactionId = value;
                    OnPropertyChanged("OriginalTransactionId");
                }
            }
        }

        /// <summary>
        /// Held as text rather than bool, so any string is accepted and compared ordinally.
        /// </summary>
        public string PartialAuth
        {
            get
            {
                return _partialAuth;
            }

            set
            {
                if (string.Equals(_partialAuth, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _partialAuth = value;
                    OnPropertyChanged("PartialAuth");
                }
            }
        }

        /// <summary>
        /// Text, not a number: "7" and "07" are different values and switching between them raises
        /// the event.
        /// </summary>
        public string RecordNumber
        {
            get
            {
                return _recordNumber;
            }

            set
            {
                if (string.Equals(_recordNumber, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _recordNumber = value;
                    OnPropertyChanged("RecordNumber");
                }
            }
        }

        /// <summary>
        /// Stored and notified independently of InvoiceNo and SequenceNo; the class keeps no
        /// relation among these reference values.
        /// </summary>
        public string RefNo
        {
            get
            {
                return _refNo;
            }

            set
            {
                if (string.Equals(_refNo, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _refNo = value;
                    OnPropertyChanged("RefNo");
                }
            }
        }

        /// <summary>
        /// Assigning true twice in a row raises only one event. A listener that needs a second
        /// trigger must see the value set back to false first.
        /// </summary>
        public bool ReloadOrdersList
        {
            get
            {
                return _reloadOrdersList;
            }

            set
            {
                if (_reloadOrdersList == value)
                {
                    return;
                }
                else
                {
                    _reloadOrdersList = value;
                    OnPropertyChanged("ReloadOrdersList");
                }
            }
        }

        /// <summary>
        /// Held as plain text, so any string is accepted with no check against a list of devices.
        /// </summary>
        public string SecureDevice
        {
            get
            {
                return _secureDevice;
            }

            set
            {
                if (string.Equals(_secureDevice, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _secureDevice = value;
                    OnPropertyChanged("SecureDevice");
                }
            }
        }

        /// <summary>
        /// Not incremented or generated here; it only changes when a caller assigns a different
        /// string.
        /// </summary>
        public string SequenceNo
        {
            get
            {
                return _sequenceNo;
            }

            set
            {
                if (string.Equals(_sequenceNo, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _sequenceNo = value;
                    OnPropertyChanged("SequenceNo");
                }
            }
        }

        /// <summary>
        /// Stored as text with the same ordinal equality check as the other strings, so an
        /// identical reassignment stays silent.
        /// </summary>
        public string ShiftId
        {
            get
            {
                return _shiftId;
            }

            set
            {
                if (string.Equals(_shiftId, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _shiftId = value;
                    OnPropertyChanged("ShiftId");
                }
            }
        }

        /// <summary>
        /// Compared ordinally in full on every set, so the cost of the equality check grows with
        /// the string's length.
        /// </summary>
        public string Signature
        {
            get
            {
                return _signature;
            }

            set
            {
                if (string.Equals(_signature, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _signature = value;
                    OnPropertyChanged("Signature");
                }
            }
        }

        /// <summary>
        /// Notifies as "TerminalId", while the related TerminalName uses its own name; the two are
        /// never updated together.
        /// </summary>
        public string TerminalId
        {
            get
            {
                return _terminalId;
            }

            set
            {
                if (string.Equals(_terminalId, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _terminalId = value;
                    OnPropertyChanged("TerminalId");
                }
            }
        }

        public string TerminalName
        {
            get
            {
                return _terminalName;
            }

            set
            {
                if (string.Equals(_terminalName, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _terminalName = value;
                    OnPropertyChanged("TerminalName");
                }
            }
        }

        /// <summary>
        /// Enum comparison uses the underlying value, so assigning a different enum name that
        /// shares the same number counts as equal and raises no event.
        /// </summary>
        public Enums.eGIFTePayTranCode TranCode
        {
            get
            {
                return _tranCode;
            }

            set
            {
                if (_tranCode == value)
                {
                    return;
                }
                else
                {
                    _tranCode = value;
                    OnPropertyChanged("TranCode");
                }
            }
        }

        /// <summary>
        /// Separate from OriginalCustomerCode; setting one leaves the other and its notification
        /// untouched.
        /// </summary>
        public string TranInfoCustomerCode
        {
            get
            {
                return _tranInfoCustomerCode;
            }

            set
            {
                if (string.Equals(_tranInfoCustomerCode, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _tranInfoCustomerCode = value;
                    OnPropertyChanged("TranInfoCustomerCode");
                }
            }
        }

        /// <summary>
        /// String-typed, unlike the enum-typed TranCode, and not kept in step with it: changing
        /// either leaves the other as it was.
        /// </summary>
        public string TranType
        {
            get
            {
                return _tranType;
            }

            set
            {
                if (string.Equals(_tranType, value, System.StringComparison.Ordinal))
                {
                    return;
                }
                else
                {
                    _tranType = value;
                    OnPropertyChanged("TranType");
                }
            }
        }

        #endregion Properties
    }
}
