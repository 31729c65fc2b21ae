/*
 * Carries the fields of one card transaction (identifiers, amounts, card details, flags, and
 * request and response text) and reports each change to bound listeners. Every property setter
 * compares the new value with its private field and returns early when they are equal. Otherwise
 * it stores the value and calls OnPropertyChanged with the property's name. The constructor sets
 * IsVoiceAuth to false inside a try block that hands any exception to ErrorLog.WriteErrorLog
 * instead of letting it escape. Numbers use int and double, text uses ordinal string comparison,
 * and the transaction kind uses Enums.CredomaticTransactionType.
 */
using System;
using System.ComponentModel;
using SettingsHelpers;

namespace LormeTia
{
    public class CredomaticTransaction : INotifyPropertyChanged
    {
        /// <summary>
        /// All fields start at their defaults: 0 for ints and doubles, false for bools, null for
        /// strings, and the enum's zero value for _transactionType.
        /// </summary>
        private int _newCCTransactionId;
        private int _zenraRexCcTransTypeId;
        private double _zenraRexChargeAmount;
        private int _barTabId;
        private string _cardholder;
        private string _cardType;
        private int _cashierId;
        private bool _isBarTab;
        private bool _isSwiped;
        private bool _isVoiceAuth;
        private string _maskedAccount;
        private int _orderId;
        private int _originalCard4;
        private string _originalTxAuthNo;
        private bool _reloadOrdersList;
        private string _requestString;
        private string _responseXml;
        private double _tipAmount;
        private Enums.CredomaticTransactionType _transactionType;
        private string _uniqueTransId;
        private int _posStationId;

        /// <summary>
        /// Virtual, so a derived class can override it to react to changes or suppress
        /// notification; unlike the other classes in this set, it takes the name and builds the
        /// event args itself on each call.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(PropertyName));
        }

        /// <summary>
        /// Raised once per effective change; a setter that receives a value equal to the stored one
        /// stays silent.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// The assignment matches the field's default, so the setter returns early and no event is
        /// raised; the catch logs any exception and lets construction complete.
        /// </summary>
        public CredomaticTransaction()
        {
            try
            {
                IsVoiceAuth = false;
            }
            catch (Exception ex)
            {
                ErrorLog.WriteErrorLog(ex);
            }
        }

        public int ZenraRexCCTransTypeID
        {
            get { return _zenraRexCcTransTypeId; }
            set
            {
                if (_zenraRexCcTransTypeId == value) return;
                _zenraRexCcTransTypeId = value;
                OnPropertyChanged("ZenraRexCCTransTypeID");
            }
        }

        public double ZenraRexChargeAmount
        {
            get { return _zenraRexChargeAmount; }
            set
            {
                // Exact double equality: NaN never equals itself, so assigning NaN again raises
                // the event each time, and 0.1 + 0.2 differs from 0.3 and counts as a change.
                if (_zenraRexChargeAmount == value) return;
                _zenraRexChargeAmount = value;
                OnPropertyChanged("ZenraRexChargeAmount");
            }
        }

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

        public string Cardholder
        {
            get { return _cardholder; }
            set
            {
                if (string.Equals(_cardholder, value, StringComparison.Ordinal)) return;
                _cardholder = value;
                OnPropertyChanged("Cardholder");
            }
        }

        public string CardType
        {
            get { return _cardType; }
            set
            {
                if (string.Equals(_cardType, value, StringComparison.Ordinal)) return;
                _cardType = value;
                OnPropertyChanged("CardType");
            }
        }

        public int CashierId
        {
            get { return _cashierId; }
            set
            {
                if (_cashierId == value) return;
                _cashierId = value;
                OnPropertyChanged("CashierId");
            }
        }

        public bool IsBarTab
        {
            get { return _isBarTab; }
            set
            {
                if (_isBarTab == value) return;
                _isBarTab = value;
                OnPropertyChanged("IsBarTab");
            }
        }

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

        public bool IsVoiceAuth
        {
            get { return _isVoiceAuth; }
            set
            {
                if (_isVoiceAuth == value) return;
                _isVoiceAuth = value;
                OnPropertyChanged("IsVoiceAuth");
            }
        }

        public string MaskedAccount
        {
            get { return _maskedAccount; }
            set
            {
                if (string.Equals(_maskedAccount, value, StringComparison.Ordinal)) return;
                _maskedAccount = value;
                OnPropertyChanged("MaskedAccount");
            }
        }

        public int NewCCTransactionId
        {
            get { return _newCCTransactionId; }
            set
            {
                if (_newCCTransactionId == value) return;
                _newCCTransactionId = value;
                OnPropertyChanged("NewCCTransactionId");
            }
        }

        public int orderId
        {
            get { return _orderId; }
            set
            {
                if (_orderId == value) return;
                _orderId = value;
                // The raised name is "orderId" with a lower-case first letter, matching this
                // property; listeners filtering on "OrderId" would not see it.
                OnPropertyChanged("orderId");
            }
        }

        public int OriginalCard4
        {
            get { return _originalCard4; }
            set
            {
                // Stored as an int, so leading zeros are not kept: the digits 0042 parsed into it
                // become 42.
                if (_originalCard4 == value) return;
                _originalCard4 = value;
                OnPropertyChanged("OriginalCard4");
            }
        }

        public string OriginalTxAuthNo
        {
            get { return _originalTxAuthNo; }
            set
            {
                if (string.Equals(_originalTxAuthNo, value, StringComparison.Ordinal)) return;
                _originalTxAuthNo = value;
                OnPropertyChanged("OriginalTxAuthNo");
            }
        }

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

        public string RequestString
        {
            get { return _requestString; }
            set
            {
                if (string.Equals(_requestString, value, StringComparison.Ordinal)) return;
                _requestString = value;
                OnPropertyChanged("RequestString");
            }
        }

        public string ResponseXML
        {
            get { return _responseXml; }
            set
            {
                if (string.Equals(_responseXml, value, StringComparison.Ordinal)) return;
                _responseXml = value;
                OnPropertyChanged("ResponseXML");
            }
        }

        public double TipAmount
        {
            get { return _tipAmount; }
            set
            {
                // As with ZenraRexChargeAmount, equality is exact, so a recomputed tip that
                // differs only in the last binary digit still counts as a change.
                if (_tipAmount == value) return;
                _tipAmount = value;
                OnPropertyChanged("TipAmount");
            }
        }

        public Enums.CredomaticTransactionType TransactionType
        {
            get { return _transactionType; }
            set
            {
                // Enum values compare by their underlying number, so an undefined numeric value
                // cast to the enum is stored and raised like any other.
                if (_transactionType == value) return;
                _transactionType = value;
                OnPropertyChanged("TransactionType");
            }
        }

        public string UniqueTransID
        {
            get { return _uniqueTransId; }
            set
            {
                // Compared ordinally, so IDs differing only in letter case are different values
                // and raise the event.
                if (string.Equals(_uniqueTransId, value, StringComparison.Ordinal)) return;
                _uniqueTransId = value;
                OnPropertyChanged("UniqueTransID");
            }
        }

        public int PosStationId
        {
            get { return _posStationId; }
            set
            {
                if (_posStationId == value) return;
                _posStationId = value;
                OnPropertyChanged("PosStationId");
            }
        }
    }
}
