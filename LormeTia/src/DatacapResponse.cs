/*
 * Holds the fields of one payment response as a bindable object. Every property wraps a private
 * backing field, and its setter compares the incoming value with the stored one. When they match
 * it returns early; otherwise it stores the value and raises PropertyChanged with the property's
 * name. String properties use ordinal comparison, so a change in letter case alone counts as a
 * change and notifies. Strings start empty and numbers and flags start at zero or false, except
 * CashDrawerId, which starts at 1, and IsSwiped, which starts at true. No setter validates, parses
 * or converts its value.
 */
using System;
using System.ComponentModel;

namespace LormeTia
{
    public class DatacapResponse : INotifyPropertyChanged
    {
        /// <summary>
        /// Does nothing beyond what the field initializers already did, so a new instance holds the
        /// default of each backing field and raises no change events while being built.
        /// </summary>
        public DatacapResponse()
        {

        }

    
        /// <summary>
        /// Raised synchronously from OnPropertyChanged after a setter has stored its new value, so
        /// a handler that reads the property sees the updated value; it stays null until something
        /// subscribes.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Protected and virtual, so a derived class can intercept or extend every notification.
        /// Each setter passes the property name as a string literal, which must stay equal to the
        /// property's real name, because listeners such as data bindings match on that text.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            // The null-conditional call makes raising the event a no-op when there are no
            // subscribers, and it reads the delegate once, so a handler removed on another thread
            // between the check and the call cannot cause a null dereference.
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(PropertyName));
        }

        /// <summary>
        /// Starts as an empty string rather than null, so callers can read the string properties
        /// without a null check until someone assigns null explicitly.
        /// </summary>
        private string acctNo = string.Empty;
        public string AcctNo
        {
            get
            {
                return acctNo;
            }
            set
            {
                // Assigning null while the field is empty is not equal under string.Equals, so
                // null is stored and an event is raised; assigning null a second time returns
                // here, because two nulls compare equal. The same holds for every string property
                // below.
                if (string.Equals(acctNo, value, StringComparison.Ordinal))
                    return;

                // The field is assigned before the event is raised so handlers see the new value;
                // swapping these two lines would hand listeners the old one.
                acctNo = value;
                OnPropertyChanged("AcctNo");
            }
        }

        private string acqRefData = string.Empty;
        public string AcqRefData
        {
            get
            {
                return acqRefData;
            }
            set
            {
                if (string.Equals(acqRefData, value, StringComparison.Ordinal))
                    return;

                acqRefData = value;
                OnPropertyChanged("AcqRefData");
            }
        }

        private int zenraRexCCTransTypeID = 0;
        public int ZenraRexCCTransTypeID
        {
            get
            {
                return zenraRexCCTransTypeID;
            }
            set
            {
                // Integer equality guard: assigning the current value, such as 0 on a fresh
                // instance, raises no event.
                if (zenraRexCCTransTypeID == value)
                    return;

                zenraRexCCTransTypeID = value;
                OnPropertyChanged("ZenraRexCCTransTypeID");
            }
        }

        /// <summary>
        /// The only floating-point field; the other amount properties in this class are strings,
        /// and nothing here converts between them.
        /// </summary>
        private double zenraRexChargeAmount = 0;
        public double ZenraRexChargeAmount
        {
            get
            {
                return zenraRexChargeAmount;
            }
            set
            {
                // Compares doubles with ==, so switching between 0.0 and -0.0 counts as no change
                // and raises nothing, while NaN never equals itself and so is stored and announced
                // on every assignment.
                if (zenraRexChargeAmount == value)
                    return;

                zenraRexChargeAmount = value;
                OnPropertyChanged("ZenraRexChargeAmount");
            }
        }

        /// <summary>
        /// Like the other amount properties, kept as text exactly as assigned; no numeric format or
        /// currency is checked, so "10.00" and "10" are different values and switching between them
        /// notifies.
        /// </summary>
        private string amountAuthorize = string.Empty;
        public string AmountAuthorize
        {
            get
            {
                return amountAuthorize;
            }
            set
            {
                if (string.Equals(amountAuthorize, value, StringComparison.Ordinal))
                    return;

                amountAuthorize = value;
                OnPropertyChanged("AmountAuthorize");
            }
        }

        private string amountBalance = string.Empty;
        public string AmountBalance
        {
            get
            {
                return amountBalance;
            }
            set
            {
                if (string.Equals(amountBalance, value, StringComparison.Ordinal))
                    return;

                amountBalance = value;
                OnPropertyChanged("AmountBalance");
            }
        }

        private string amountCashBack = string.Empty;
        public string AmountCashBack
        {
            get
            {
                return amountCashBack;
            }
            set
            {
                if (string.Equals(amountCashBack, value, StringComparison.Ordinal))
                    return;

                amountCashBack = value;
                OnPropertyChanged("AmountCashBack");
            }
        }

        private string amountGratuity = string.Empty;
        public string AmountGratuity
        {
            get
            {
                return amountGratuity;
            }
            set
            {
                if (string.Equals(amountGratuity, value, StringComparison.Ordinal))
                    return;

                amountGratuity = value;
                OnPropertyChanged("AmountGratuity");
            }
        }

        private string amountPurchase = string.Empty;
        public string AmountPurchase
        {
            get
            {
                return amountPurchase;
            }
            set
            {
                if (string.Equals(amountPurchase, value, StringComparison.Ordinal))
                    return;

                amountPurchase = value;
                OnPropertyChanged("AmountPurchase");
            }
        }

        private string authCode = string.Empty;
        public string AuthCode
        {
            get
            {
                return authCode;
            }
            set
            {
                if (string.Equals(authCode, value, StringComparison.Ordinal))
                    return;

                authCode = value;
                OnPropertyChanged("AuthCode");
            }
        }

        private string avsResult = string.Empty;
        public string AVSResult
        {
            get
            {
                return avsResult;
            }
            set
            {
                if (string.Equals(avsResult, value, StringComparison.Ordinal))
                    return;

                avsResult = value;
                OnPropertyChanged("AVSResult");
            }
        }

        /// <summary>
        /// Zero is both the default and an ordinary int value, so this class cannot tell an unset
        /// id from an id of 0.
        /// </summary>
        private int barTabId = 0;
        public int BarTabId
        {
            get
            {
                return barTabId;
            }
            set
            {
                if (barTabId == value)
                    return;

                barTabId = value;
                OnPropertyChanged("BarTabId");
            }
        }

        private string captureStatus = string.Empty;
        public string CaptureStatus
        {
            get
            {
                return captureStatus;
            }
            set
            {
                if (string.Equals(captureStatus, value, StringComparison.Ordinal))
                    return;

                captureStatus = value;
                OnPropertyChanged("CaptureStatus");
            }
        }

        private string cardMember = string.Empty;
        public string CardMember
        {
            get
            {
                return cardMember;
            }
            set
            {
                if (string.Equals(cardMember, value, StringComparison.Ordinal))
                    return;

                cardMember = value;
                OnPropertyChanged("CardMember");
            }
        }

        private string cardType = string.Empty;
        public string CardType
        {
            get
            {
                return cardType;
            }
            set
            {
                if (string.Equals(cardType, value, StringComparison.Ordinal))
                    return;

                cardType = value;
                OnPropertyChanged("CardType");
            }
        }

        /// <summary>
        /// The one integer that does not start at zero: a new instance reports 1, and assigning 1
        /// raises nothing because the guard sees no change.
        /// </summary>
        private int cashDrawerId = 1;
        public int CashDrawerId
        {
            get
            {
                return cashDrawerId;
            }
            set
            {
                if (cashDrawerId == value)
                    return;

                cashDrawerId = value;
                OnPropertyChanged("CashDrawerId");
            }
        }

        /// <summary>
        /// Status and result codes are plain strings that nothing in this class interprets, so an
        /// empty value means only that nothing has been assigned yet.
        /// </summary>
        private string cmdStatus = string.Empty;
        public string CmdStatus
        {
            get
            {
                return cmdStatus;
            }
            set
            {
                if (string.Equals(cmdStatus, value, StringComparison.Ordinal))
                    return;

                cmdStatus = value;
                OnPropertyChanged("CmdStatus");
            }
        }

        private string cVVResult = string.Empty;
        public string CVVResult
        {
            get
            {
                return cVVResult;
            }
            set
            {
                if (string.Equals(cVVResult, value, StringComparison.Ordinal))
                    return;

                cVVResult = value;
                OnPropertyChanged("CVVResult");
            }
        }

        private string dSIXReturnCode = string.Empty;
        public string DSIXReturnCode
        {
            get
            {
                return dSIXReturnCode;
            }
            set
            {
                if (string.Equals(dSIXReturnCode, value, StringComparison.Ordinal))
                    return;

                dSIXReturnCode = value;
                OnPropertyChanged("DSIXReturnCode");
            }
        }

        /// <summary>
        /// Held as a string, so a rate such as "1.25" cannot be used in arithmetic until a caller
        /// parses it; the setter neither parses nor rejects non-numeric text.
        /// </summary>
        private string exchangeRate = string.Empty;
        public string ExchangeRate
        {
            get
            {
                return exchangeRate;
            }
            set
            {
                if (string.Equals(exchangeRate, value, StringComparison.Ordinal))
                    return;

                exchangeRate = value;
                OnPropertyChanged("ExchangeRate");
            }
        }

        /// <summary>
        /// Stored as text in whatever format is assigned; no date parsing or range check happens
        /// here.
        /// </summary>
        private string expDate = string.Empty;
        public string ExpDate
        {
            get
            {
                return expDate;
            }
            set
            {
                if (string.Equals(expDate, value, StringComparison.Ordinal))
                    return;

                expDate = value;
                OnPropertyChanged("ExpDate");
            }
        }

        private string invoiceNo = string.Empty;
        public string InvoiceNo
        {
            get
            {
                return invoiceNo;
            }
            set
            {
                if (string.Equals(invoiceNo, value, StringComparison.Ordinal))
                    return;

                invoiceNo = value;
                OnPropertyChanged("InvoiceNo");
            }
        }

        private string issueCurrency = string.Empty;
        public string IssueCurrency
        {
            get
            {
                return issueCurrency;
            }
            set
            {
                if (string.Equals(issueCurrency, value, StringComparison.Ordinal))
                    return;

                issueCurrency = value;
                OnPropertyChanged("IssueCurrency");
            }
        }

        /// <summary>
        /// The ending and previous balances are independent strings; the class computes neither
        /// from the other, nor from any amount property.
        /// </summary>
        private string issueCurrencyEndingBalance = string.Empty;
        public string IssueCurrencyEndingBalance
        {
            get
            {
                return issueCurrencyEndingBalance;
            }
            set
            {
                if (string.Equals(issueCurrencyEndingBalance, value, StringComparison.Ordinal))
                    return;

                issueCurrencyEndingBalance = value;
                OnPropertyChanged("IssueCurrencyEndingBalance");
            }
        }

        private string issueCurrencyPreviousBalance = string.Empty;
        public string IssueCurrencyPreviousBalance
        {
            get
            {
                return issueCurrencyPreviousBalance;
            }
            set
            {
                if (string.Equals(issueCurrencyPreviousBalance, value, StringComparison.Ordinal))
                    return;

                issueCurrencyPreviousBalance = value;
                OnPropertyChanged("IssueCurrencyPreviousBalance");
            }
        }

        /// <summary>
        /// Starts true, so a fresh instance reports true before anything is assigned, and assigning
        /// false is the first change that raises an event.
        /// </summary>
        private bool isSwiped = true;
        public bool IsSwiped
        {
            get
            {
                return isSwiped;
            }
            set
            {
                if (isSwiped == value)
                    return;

                isSwiped = value;
                OnPropertyChanged("IsSwiped");
            }
        }

        private string memo = string.Empty;
        public string Memo
        {
            get
            {
                return memo;
            }
            set
            {
                if (string.Equals(memo, value, StringComparison.Ordinal))
                    return;

                memo = value;
                OnPropertyChanged("Memo");
            }
        }

        private string merchantId = string.Empty;
        public string MerchantId
        {
            get
            {
                return merchantId;
            }
            set
            {
                if (string.Equals(merchantId, value, StringComparison.Ordinal))
                    return;

                merchantId = value;
                OnPropertyChanged("MerchantId");
            }
        }

        private string operatorID = string.Empty;
        public string OperatorID
        {
            get
            {
                return operatorID;
            }
            set
            {
                if (string.Equals(operatorID, value, StringComparison.Ordinal))
                    return;

                operatorID = value;
                OnPropertyChanged("OperatorID");
            }
        }

        /// <summary>
        /// Kept as an int, unlike the neighbouring identifiers held as strings, so it cannot keep
        /// leading zeros: 42 and 0042 are the same value here, and 0 doubles as the unset default.
        /// </summary>
        private int originalCard4 = 0;
        public int OriginalCard4
        {
            get
            {
                return originalCard4;
            }
            set
            {
                if (originalCard4 == value)
                    return;

                originalCard4 = value;
                OnPropertyChanged("OriginalCard4");
            }
        }

        private string originalTxAuthNo = string.Empty;
        public string OriginalTxAuthNo
        {
            get
            {
                return originalTxAuthNo;
            }
            set
            {
                if (string.Equals(originalTxAuthNo, value, StringComparison.Ordinal))
                    return;

                originalTxAuthNo = value;
                OnPropertyChanged("OriginalTxAuthNo");
            }
        }

        private string prePaidExp = string.Empty;
        public string PrePaidExp
        {
            get
            {
                return prePaidExp;
            }
            set
            {
                if (string.Equals(prePaidExp, value, StringComparison.Ordinal))
                    return;

                prePaidExp = value;
                OnPropertyChanged("PrePaidExp");
            }
        }

        private string processData = string.Empty;
        public string ProcessData
        {
            get
            {
                return processData;
            }
            set
            {
                if (string.Equals(processData, value, StringComparison.Ordinal))
                    return;

                processData = value;
                OnPropertyChanged("ProcessData");
            }
        }

        private string recordNo = string.Empty;
        public string RecordNo
        {
            get
            {
                return recordNo;
            }
            set
            {
                if (string.Equals(recordNo, value, StringComparison.Ordinal))
                    return;

                recordNo = value;
                OnPropertyChanged("RecordNo");
            }
        }

        private string refNo = string.Empty;
        public string RefNo
        {
            get
            {
                return refNo;
            }
            set
            {
                if (string.Equals(refNo, value, StringComparison.Ordinal))
                    return;

                refNo = value;
                OnPropertyChanged("RefNo");
            }
        }

        private string responseOrigin = string.Empty;
        public string ResponseOrigin
        {
            get
            {
                return responseOrigin;
            }
            set
            {
                if (string.Equals(responseOrigin, value, StringComparison.Ordinal))
                    return;

                responseOrigin = value;
                OnPropertyChanged("ResponseOrigin");
            }
        }

        private string sequenceNo = string.Empty;
        public string SequenceNo
        {
            get
            {
                return sequenceNo;
            }
            set
            {
                if (string.Equals(sequenceNo, value, StringComparison.Ordinal))
                    return;

                sequenceNo = value;
                OnPropertyChanged("SequenceNo");
            }
        }

        private string terminalId = string.Empty;
        public string TerminalId
        {
            get
            {
                return terminalId;
            }
            set
            {
                if (string.Equals(terminalId, value, StringComparison.Ordinal))
                    return;

                terminalId = value;
                OnPropertyChanged("TerminalId");
            }
        }

        private string textResponse = string.Empty;
        public string TextResponse
        {
            get
            {
                return textResponse;
            }
            set
            {
                if (string.Equals(textResponse, value, StringComparison.Ordinal))
                    return;

                textResponse = value;
                OnPropertyChanged("TextResponse");
            }
        }

        private string tranCode = string.Empty;
        public string TranCode
        {
            get
            {
                return tranCode;
            }
            set
            {
                if (string.Equals(tranCode, value, StringComparison.Ordinal))
                    return;

                tranCode = value;
                OnPropertyChanged("TranCode");
            }
        }

        private string userTraceData = string.Empty;
        public string UserTraceData
        {
            get
            {
                return userTraceData;
            }
            set
            {
                if (string.Equals(userTraceData, value, StringComparison.Ordinal))
                    return;

                userTraceData = value;
                OnPropertyChanged("UserTraceData");
            }
        }

        private string voucherNo = string.Empty;
        public string VoucherNo
        {
            get
            {
                return voucherNo;
            }
            set
            {
                if (string.Equals(voucherNo, value, StringComparison.Ordinal))
                    return;

                voucherNo = value;
                OnPropertyChanged("VoucherNo");
            }
        }

        /// <summary>
        /// Stores request text verbatim. string.Equals checks the reference and length first and
        /// then compares the contents, so reassigning a long identical payload scans it in full but
        /// raises nothing.
        /// </summary>
        private string xMLRequest = string.Empty;
        public string XMLRequest
        {
            get
            {
                return xMLRequest;
            }
            set
            {
                if (string.Equals(xMLRequest, value, StringComparison.Ordinal))
                    return;

                xMLRequest = value;
                OnPropertyChanged("XMLRequest");
            }
        }

        /// <summary>
        /// Response text stored verbatim with the same ordinal guard as the request, so the two are
        /// set and notified independently of each other.
        /// </summary>
        private string xMLResponse = string.Empty;
        public string XMLResponse
        {
            get
            {
                return xMLResponse;
            }
            set
            {
                if (string.Equals(xMLResponse, value, StringComparison.Ordinal))
                    return;

                xMLResponse = value;
                OnPropertyChanged("XMLResponse");
            }
        }

        private bool isDCDirect = false;
        public bool IsDCDirect
        {
            get
            {
                return isDCDirect;
            }
            set
            {
                // Defaults to false like any fresh bool, so only assigning true produces the first
                // notification.
                if (isDCDirect == value)
                    return;

                isDCDirect = value;
                OnPropertyChanged("IsDCDirect");
            }
        }
    }
}
