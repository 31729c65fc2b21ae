/*
 * Stores one response record as a set of mostly string fields plus a few integer, double and
 * boolean ones, and tells listeners whenever any of them changes. Every property follows the same
 * pattern: the setter compares the incoming value with its backing field and returns at once when
 * they match. Otherwise it stores the value and calls OnPropertyChanged with the property's own
 * name. Because the event fires only after the field is written, a handler that reads the property
 * back already sees the new value. There is no constructor logic and no validation, so callers
 * fill the object by plain assignment in any order, and each assignment that changes a value
 * produces exactly one notification.
 */
using System.ComponentModel;

namespace LormeTia
{
    /// <summary>
    /// Implements INotifyPropertyChanged so data binding or other subscribers can follow edits.
    /// Apart from the notification helper the class has no methods, so all of its behaviour lives
    /// in the property setters.
    /// </summary>
    public class GIFTePayResponse : INotifyPropertyChanged
    {
        /// <summary>
        /// Subscribers receive this instance as sender and the changed property's name. With no
        /// subscribers the event field is null, and setters still store values normally.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Protected and virtual so a derived class can intercept or extend notifications. Every
        /// setter in the class goes through this method, so an override affects all properties at
        /// once.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            // The null-conditional call skips raising when nothing is subscribed. Handlers run
            // synchronously on the thread that did the assignment, before the setter returns, so
            // an exception thrown by a handler surfaces from the setter after the field has
            // already changed.
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(PropertyName));
        }
        /// <summary>
        /// String backing fields start as empty rather than null, so a new instance reads as empty
        /// text for each of these properties.
        /// </summary>
        private string _acctNo = string.Empty;
        /// <summary>
        /// The comparison is ordinal, so it is exact and case-sensitive: changing "abc" to "ABC"
        /// counts as a change and raises the event, while assigning the same text again does not.
        /// Assigning null over the initial empty string also counts as a change, since
        /// string.Equals treats null and empty as different.
        /// </summary>
        public string AcctNo { get { return this._acctNo; } set { if (string.Equals(this._acctNo, value, System.StringComparison.Ordinal)) return; this._acctNo = value; OnPropertyChanged(nameof(this.AcctNo)); } }
        private string _acqRefData = string.Empty;
        public string AcqRefData { get { return this._acqRefData; } set { if (string.Equals(this._acqRefData, value, System.StringComparison.Ordinal)) return; this._acqRefData = value; OnPropertyChanged(nameof(this.AcqRefData)); } }
        private int _amigoPosCCTransTypeID;
        /// <summary>
        /// Integer properties use plain == for the no-change check, and their backing fields
        /// default to 0, so assigning 0 to a new instance raises nothing.
        /// </summary>
        public int AmigoPosCCTransTypeID { get { return this._amigoPosCCTransTypeID; } set { if (this._amigoPosCCTransTypeID == value) return; this._amigoPosCCTransTypeID = value; OnPropertyChanged(nameof(this.AmigoPosCCTransTypeID)); } }
        private double _amigoPosChargeAmount;
        /// <summary>
        /// The double check uses ==, so assigning NaN always raises the event even when the field
        /// already holds NaN, because NaN never equals itself. Values 0.0 and -0.0 compare equal,
        /// so switching between them raises nothing.
        /// </summary>
        public double AmigoPosChargeAmount { get { return this._amigoPosChargeAmount; } set { if (this._amigoPosChargeAmount == value) return; this._amigoPosChargeAmount = value; OnPropertyChanged(nameof(this.AmigoPosChargeAmount)); } }
        private string _amountAuthorize = string.Empty;
        /// <summary>
        /// Amounts are held as text, so the no-change check compares characters, not numbers:
        /// moving from "10" to "10.00" raises an event even though both read as the same amount.
        /// </summary>
        public string AmountAuthorize { get { return this._amountAuthorize; } set { if (string.Equals(this._amountAuthorize, value, System.StringComparison.Ordinal)) return; this._amountAuthorize = value; OnPropertyChanged(nameof(this.AmountAuthorize)); } }
        private string _amountBalance = string.Empty;
        public string AmountBalance { get { return this._amountBalance; } set { if (string.Equals(this._amountBalance, value, System.StringComparison.Ordinal)) return; this._amountBalance = value; OnPropertyChanged(nameof(this.AmountBalance)); } }
        private string _amountCashBack = string.Empty;
        public string AmountCashBack { get { return this._amountCashBack; } set { if (string.Equals(this._amountCashBack, value, System.StringComparison.Ordinal)) return; this._amountCashBack = value; OnPropertyChanged(nameof(this.AmountCashBack)); } }
        private string _amountGratuity = string.Empty;
        public string AmountGratuity { get { return this._amountGratuity; } set { if (string.Equals(this._amountGratuity, value, System.StringComparison.Ordinal)) return; this._amountGratuity = value; OnPropertyChanged(nameof(this.AmountGratuity)); } }
        private string _amountPurchase = string.Empty;
        public string AmountPurchase { get { return this._amountPurchase; } set { if (string.Equals(this._amountPurchase, value, System.StringComparison.Ordinal)) return; this._amountPurchase = value; OnPropertyChanged(nameof(this.AmountPurchase)); } }
        private string _authCode = string.Empty;
        public string AuthCode { get { return this._authCode; } set { if (string.Equals(this._authCode, value, System.StringComparison.Ordinal)) return; this._authCode = value; OnPropertyChanged(nameof(this.AuthCode)); } }
        private string _avsResult = string.Empty;
        public string AVSResult { get { return this._avsResult; } set { if (string.Equals(this._avsResult, value, System.StringComparison.Ordinal)) return; this._avsResult = value; OnPropertyChanged(nameof(this.AVSResult)); } }
        private int _BarTabId;
        public int BarTabId { get { return this._BarTabId; } set { if (this._BarTabId == value) return; this._BarTabId = value; OnPropertyChanged(nameof(this.BarTabId)); } }
        private string _captureStatus = string.Empty;
        public string CaptureStatus { get { return this._captureStatus; } set { if (string.Equals(this._captureStatus, value, System.StringComparison.Ordinal)) return; this._captureStatus = value; OnPropertyChanged(nameof(this.CaptureStatus)); } }
        private string _cardMember = string.Empty;
        public string CardMember { get { return this._cardMember; } set { if (string.Equals(this._cardMember, value, System.StringComparison.Ordinal)) return; this._cardMember = value; OnPropertyChanged(nameof(this.CardMember)); } }
        private string _cardType = string.Empty;
        public string CardType { get { return this._cardType; } set { if (string.Equals(this._cardType, value, System.StringComparison.Ordinal)) return; this._cardType = value; OnPropertyChanged(nameof(this.CardType)); } }
        /// <summary>
        /// Unlike the other integer fields, this one starts at 1 instead of 0. A new instance
        /// therefore reports 1 until assigned otherwise, and assigning 1 to it raises no event,
        /// while assigning 0 does.
        /// </summary>
        private int _cashDrawerId = 1;
        public int CashDrawerId { get { return this._cashDrawerId; } set { if (this._cashDrawerId == value) return; this._cashDrawerId = value; OnPropertyChanged(nameof(this.CashDrawerId)); } }
        private string _cmdStatus = string.Empty;
        public string CmdStatus { get { return this._cmdStatus; } set { if (string.Equals(this._cmdStatus, value, System.StringComparison.Ordinal)) return; this._cmdStatus = value; OnPropertyChanged(nameof(this.CmdStatus)); } }
        private string _cvvResult = string.Empty;
        public string CVVResult { get { return this._cvvResult; } set { if (string.Equals(this._cvvResult, value, System.StringComparison.Ordinal)) return; this._cvvResult = value; OnPropertyChanged(nameof(this.CVVResult)); } }
        private string _dsixReturnCode = string.Empty;
        public string DSIXReturnCode { get { return this._dsixReturnCode; } set { if (string.Equals(this._dsixReturnCode, value, System.StringComparison.Ordinal)) return; this._dsixReturnCode = value; OnPropertyChanged(nameof(this.DSIXReturnCode)); } }
        private string _exchangeRate = string.Empty;
        public string ExchangeRate { get { return this._exchangeRate; } set { if (string.Equals(this._exchangeRate, value, System.StringComparison.Ordinal)) return; this._exchangeRate = value; OnPropertyChanged(nameof(this.ExchangeRate)); } }
        private string _expDate = string.Empty;
        public string ExpDate { get { return this._expDate; } set { if (string.Equals(this._expDate, value, System.StringComparison.Ordinal)) return; this._expDate = value; OnPropertyChanged(nameof(this.ExpDate)); } }
        private string _invoiceNo = string.Empty;
        public string InvoiceNo { get { return this._invoiceNo; } set { if (string.Equals(this._invoiceNo, value, System.StringComparison.Ordinal)) return; this._invoiceNo = value; OnPropertyChanged(nameof(this.InvoiceNo)); } }
        private string _issueCurrency = string.Empty;
        public string IssueCurrency { get { return this._issueCurrency; } set { if (string.Equals(this._issueCurrency, value, System.StringComparison.Ordinal)) return; this._issueCurrency = value; OnPropertyChanged(nameof(this.IssueCurrency)); } }
        private string _issueCurrencyEndingBalance = string.Empty;
        public string IssueCurrencyEndingBalance { get { return this._issueCurrencyEndingBalance; } set { if (string.Equals(this._issueCurrencyEndingBalance, value, System.StringComparison.Ordinal)) return; this._issueCurrencyEndingBalance = value; OnPropertyChanged(nameof(this.IssueCurrencyEndingBalance)); } }
        private string _issueCurrencyPreviousBalance = string.Empty;
        public string IssueCurrencyPreviousBalance { get { return this._issueCurrencyPreviousBalance; } set { if (string.Equals(this._issueCurrencyPreviousBalance, value, System.StringComparison.Ordinal)) return; this._issueCurrencyPreviousBalance = value; OnPropertyChanged(nameof(this.IssueCurrencyPreviousBalance)); } }
        private bool _isSwiped;
        /// <summary>
        /// The field defaults to false, so setting false on a new instance produces no
        /// notification; only the first switch to true does.
        /// </summary>
        public bool IsSwiped { get { return this._isSwiped; } set { if (this._isSwiped == value) return; this._isSwiped = value; OnPropertyChanged(nameof(this.IsSwiped)); } }
        private string _memo = string.Empty;
        public string Memo { get { return this._memo; } set { if (string.Equals(this._memo, value, System.StringComparison.Ordinal)) return; this._memo = value; OnPropertyChanged(nameof(this.Memo)); } }
        private string _merchantId = string.Empty;
        public string MerchantId { get { return this._merchantId; } set { if (string.Equals(this._merchantId, value, System.StringComparison.Ordinal)) return; this._merchantId = value; OnPropertyChanged(nameof(this.MerchantId)); } }
        private string _operatorID = string.Empty;
        public string OperatorID { get { return this._operatorID; } set { if (string.Equals(this._operatorID, value, System.StringComparison.Ordinal)) return; this._operatorID = value; OnPropertyChanged(nameof(this.OperatorID)); } }
        private int _originalCard4;
        public int OriginalCard4 { get { return this._originalCard4; } set { if (this._originalCard4 == value) return; this._originalCard4 = value; OnPropertyChanged(nameof(this.OriginalCard4)); } }
        /// <summary>
        /// This field has no initializer, so unlike the other string fields it starts as null.
        /// Setting it to null on a new instance raises nothing, while setting it to an empty string
        /// raises a notification.
        /// </summary>
        private string _originalTxAuthNo;
        /// <summary>
        /// Readers of this property must allow for null even when nothing was ever assigned,
        /// whereas the other string properties return empty text by default.
        /// </summary>
        public string OriginalTxAuthNo { get { return this._originalTxAuthNo; } set { if (string.Equals(this._originalTxAuthNo, value, System.StringComparison.Ordinal)) return; this._originalTxAuthNo = value; OnPropertyChanged(nameof(this.OriginalTxAuthNo)); } }
        private string _prePaidExp = string.Empty;
        public string PrePaidExp { get { return this._prePaidExp; } set { if (string.Equals(this._prePaidExp, value, System.StringComparison.Ordinal)) return; this._prePaidExp = value; OnPropertyChanged(nameof(this.PrePaidExp)); } }
        private string _recordNo = string.Empty;
        public string RecordNo { get { return this._recordNo; } set { if (string.Equals(this._recordNo, value, System.StringComparison.Ordinal)) return; this._recordNo = value; OnPropertyChanged(nameof(this.RecordNo)); } }
        private string _refNo = string.Empty;
        /// <summary>
        /// Like every other string setter, this one stores the reference it is given without
        /// trimming or copying, so surrounding whitespace counts as a difference and triggers a
        /// notification.
        /// </summary>
        public string RefNo { get { return this._refNo; } set { if (string.Equals(this._refNo, value, System.StringComparison.Ordinal)) return; this._refNo = value; OnPropertyChanged(nameof(this.RefNo)); } }
        private string _responseOrigin = string.Empty;
        public string ResponseOrigin { get { return this._responseOrigin; } set { if (string.Equals(this._responseOrigin, value, System.StringComparison.Ordinal)) return; this._responseOrigin = value; OnPropertyChanged(nameof(this.ResponseOrigin)); } }
        private string _sequenceNo = string.Empty;
        public string SequenceNo { get { return this._sequenceNo; } set { if (string.Equals(this._sequenceNo, value, System.StringComparison.Ordinal)) return; this._sequenceNo = value; OnPropertyChanged(nameof(this.SequenceNo)); } }
        private string _terminalId = string.Empty;
        public string TerminalId { get { return this._terminalId; } set { if (string.Equals(this._terminalId, value, System.StringComparison.Ordinal)) return; this._terminalId = value; OnPropertyChanged(nameof(this.TerminalId)); } }
        private string _textResponse = string.Empty;
        public string TextResponse { get { return this._textResponse; } set { if (string.Equals(this._textResponse, value, System.StringComparison.Ordinal)) return; this._textResponse = value; OnPropertyChanged(nameof(this.TextResponse)); } }
        private string _tranCode = string.Empty;
        public string TranCode { get { return this._tranCode; } set { if (string.Equals(this._tranCode, value, System.StringComparison.Ordinal)) return; this._tranCode = value; OnPropertyChanged(nameof(this.TranCode)); } }
        private string _userTraceData = string.Empty;
        public string UserTraceData { get { return this._userTraceData; } set { if (string.Equals(this._userTraceData, value, System.StringComparison.Ordinal)) return; this._userTraceData = value; OnPropertyChanged(nameof(this.UserTraceData)); } }
        private string _voucherNo = string.Empty;
        /// <summary>
        /// nameof yields the property name at compile time, so renaming a property keeps the name
        /// passed in the event arguments in step with it, and bindings that listen for that name
        /// keep receiving updates.
        /// </summary>
        public string VoucherNo { get { return this._voucherNo; } set { if (string.Equals(this._voucherNo, value, System.StringComparison.Ordinal)) return; this._voucherNo = value; OnPropertyChanged(nameof(this.VoucherNo)); } }
    }
}
