/*
 * Holds the fields of a batch summary as text and tells bound listeners when any of them changes.
 * Each of the twelve properties wraps one private string field and follows the same order: compare
 * the incoming value with the stored one by ordinal text comparison, return if equal, otherwise
 * store it and then raise PropertyChanged with the property's own name through OnPropertyChanged.
 * Amounts, counts and times stay strings, so no parsing or validation happens here, and callers
 * read and write them as raw text.
 */
using System;
using System.ComponentModel;
using PropertyChanged;
using SettingsHelpers;

namespace LormeTia
{
    public class CredomaticBatchSummary : INotifyPropertyChanged
    {
        /// <summary>
        /// Backing fields start as null, so until a setter runs every getter returns null, not an
        /// empty string.
        /// </summary>
        private string _responseCode;
        private string _responseCodeDescription;
        private string _hostTime;
        private string _hostDate;
        private string _salesAmount;
        private string _refundsAmount;
        private string _salesTransactions;
        private string _refundsTransactions;
        private string _salesTax;
        private string _salesTip;
        private string _authorizationNumber;
        private string _voucher;

        public string responseCode
        {
            get { return _responseCode; }
            set
            {
                // Ordinal comparison treats null and null as equal, so clearing an already null
                // field raises nothing, but null versus an empty string counts as a change and
                // raises the event.
                if (string.Equals(_responseCode, value, StringComparison.Ordinal)) return;
                _responseCode = value;
                // The name string must match the property name exactly, lower-case first letter
                // included, or bindings listening for this name will not refresh; renaming the
                // property means editing this literal too.
                OnPropertyChanged(new PropertyChangedEventArgs("responseCode"));
            }
        }

        public string responseCodeDescription
        {
            get { return _responseCodeDescription; }
            set
            {
                if (string.Equals(_responseCodeDescription, value, StringComparison.Ordinal)) return;
                _responseCodeDescription = value;
                OnPropertyChanged(new PropertyChangedEventArgs("responseCodeDescription"));
            }
        }

        public string hostTime
        {
            get { return _hostTime; }
            set
            {
                if (string.Equals(_hostTime, value, StringComparison.Ordinal)) return;
                _hostTime = value;
                OnPropertyChanged(new PropertyChangedEventArgs("hostTime"));
            }
        }

        public string hostDate
        {
            get { return _hostDate; }
            set
            {
                if (string.Equals(_hostDate, value, StringComparison.Ordinal)) return;
                _hostDate = value;
                OnPropertyChanged(new PropertyChangedEventArgs("hostDate"));
            }
        }

        public string salesAmount
        {
            get { return _salesAmount; }
            set
            {
                // Comparison is on text, not value: switching from "10.00" to "10.0" raises a
                // change event even though both are the same number.
                if (string.Equals(_salesAmount, value, StringComparison.Ordinal)) return;
                _salesAmount = value;
                OnPropertyChanged(new PropertyChangedEventArgs("salesAmount"));
            }
        }

        public string refundsAmount
        {
            get { return _refundsAmount; }
            set
            {
                if (string.Equals(_refundsAmount, value, StringComparison.Ordinal)) return;
                _refundsAmount = value;
                OnPropertyChanged(new PropertyChangedEventArgs("refundsAmount"));
            }
        }

        public string salesTransactions
        {
            get { return _salesTransactions; }
            set
            {
                if (string.Equals(_salesTransactions, value, StringComparison.Ordinal)) return;
                _salesTransactions = value;
                OnPropertyChanged(new PropertyChangedEventArgs("salesTransactions"));
            }
        }

        public string refundsTransactions
        {
            get { return _refundsTransactions; }
            set
            {
                if (string.Equals(_refundsTransactions, value, StringComparison.Ordinal)) return;
                _refundsTransactions = value;
                OnPropertyChanged(new PropertyChangedEventArgs("refundsTransactions"));
            }
        }

        public string salesTax
        {
            get { return _salesTax; }
            set
            {
                if (string.Equals(_salesTax, value, StringComparison.Ordinal)) return;
                _salesTax = value;
                OnPropertyChanged(new PropertyChangedEventArgs("salesTax"));
            }
        }

        public string salesTip
        {
            get { return _salesTip; }
            set
            {
                if (string.Equals(_salesTip, value, StringComparison.Ordinal)) return;
                _salesTip = value;
                OnPropertyChanged(new PropertyChangedEventArgs("salesTip"));
            }
        }

        public string authorizationNumber
        {
            get { return _authorizationNumber; }
            set
            {
                if (string.Equals(_authorizationNumber, value, StringComparison.Ordinal)) return;
                _authorizationNumber = value;
                OnPropertyChanged(new PropertyChangedEventArgs("authorizationNumber"));
            }
        }

        public string voucher
        {
            get { return _voucher; }
            set
            {
                if (string.Equals(_voucher, value, StringComparison.Ordinal)) return;
                _voucher = value;
                OnPropertyChanged(new PropertyChangedEventArgs("voucher"));
            }
        }

        /// <summary>
        /// Handlers are called synchronously inside the setter, after the new value is already
        /// stored, so a handler reading the property sees the new value.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            // The null-conditional call reads the delegate once, so it does nothing with no
            // subscribers and does not fail if the last handler detaches between check and call;
            // an exception thrown by a handler reaches the setter's caller with the field already
            // changed.
            PropertyChanged?.Invoke(this, eventArgs);
        }
    }
}
