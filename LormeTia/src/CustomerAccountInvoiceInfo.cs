/*
 * Holds a customer's account invoice details (an expiry date, a maximum value, name, contact and
 * address text) and notifies listeners when any of them changes. Each setter compares the incoming
 * value with its private field and returns without effect when they are equal. Otherwise it stores
 * the value and raises PropertyChanged with the property's name via OnPropertyChanged. Strings are
 * compared ordinally, the date with DateTime.Equals and the maximum value with double equality, so
 * each type decides what counts as a change.
 */
using System;
using System.ComponentModel;
using PropertyChanged;

namespace LormeTia
{
    public class CustomerAccountInvoiceInfo : INotifyPropertyChanged
    {
        /// <summary>
        /// _dateExpires starts as DateTime.MinValue and _maximumValue as 0 until set; a reader
        /// cannot tell an unset date from one set to that minimum.
        /// </summary>
        private DateTime _dateExpires;
        private double _maximumValue;
        private string _lastName;
        private string _firstName;
        private string _emailAddress;
        private string _phoneNumber;
        private string _numberStreet;
        private string _addressStreet;
        private string _addressStreet2;
        private string _addressCity;
        private string _addressRegion;
        private string _addressPostalCode;

        public DateTime DateExpires
        {
            get { return _dateExpires; }
            set
            {
                // DateTime.Equals compares ticks only and ignores Kind, so replacing a local time
                // with the same clock reading marked as UTC raises no event.
                if (DateTime.Equals(_dateExpires, value)) return;
                _dateExpires = value;
                OnPropertyChanged(new PropertyChangedEventArgs("DateExpires"));
            }
        }

        public double MaximumValue
        {
            get { return _maximumValue; }
            set
            {
                // Exact double comparison: 100 replaced by 100.0 raises nothing, but NaN never
                // equals itself and so raises on every assignment.
                if (_maximumValue == value) return;
                _maximumValue = value;
                OnPropertyChanged(new PropertyChangedEventArgs("MaximumValue"));
            }
        }

        public string LastName
        {
            get { return _lastName; }
            set
            {
                // Ordinal comparison is case-sensitive, so changing "smith" to "Smith" is a change
                // and is reported.
                if (string.Equals(_lastName, value, StringComparison.Ordinal)) return;
                _lastName = value;
                OnPropertyChanged(new PropertyChangedEventArgs("LastName"));
            }
        }

        public string FirstName
        {
            get { return _firstName; }
            set
            {
                if (string.Equals(_firstName, value, StringComparison.Ordinal)) return;
                _firstName = value;
                OnPropertyChanged(new PropertyChangedEventArgs("FirstName"));
            }
        }

        public string EmailAddress
        {
            get { return _emailAddress; }
            set
            {
                if (string.Equals(_emailAddress, value, StringComparison.Ordinal)) return;
                _emailAddress = value;
                OnPropertyChanged(new PropertyChangedEventArgs("EmailAddress"));
            }
        }

        public string PhoneNumber
        {
            get { return _phoneNumber; }
            set
            {
                if (string.Equals(_phoneNumber, value, StringComparison.Ordinal)) return;
                _phoneNumber = value;
                OnPropertyChanged(new PropertyChangedEventArgs("PhoneNumber"));
            }
        }

        /// <summary>
        /// NumberStreet and AddressStreet are separate fields with separate events; changing one
        /// does not notify listeners of the other.
        /// </summary>
        public string NumberStreet
        {
            get { return _numberStreet; }
            set
            {
                if (string.Equals(_numberStreet, value, StringComparison.Ordinal)) return;
                _numberStreet = value;
                OnPropertyChanged(new PropertyChangedEventArgs("NumberStreet"));
            }
        }

        public string AddressStreet
        {
            get { return _addressStreet; }
            set
            {
                if (string.Equals(_addressStreet, value, StringComparison.Ordinal)) return;
                _addressStreet = value;
                OnPropertyChanged(new PropertyChangedEventArgs("AddressStreet"));
            }
        }

        public string AddressStreet2
        {
            get { return _addressStreet2; }
            set
            {
                if (string.Equals(_addressStreet2, value, StringComparison.Ordinal)) return;
                _addressStreet2 = value;
                OnPropertyChanged(new PropertyChangedEventArgs("AddressStreet2"));
            }
        }

        public string AddressCity
        {
            get { return _addressCity; }
            set
            {
                if (string.Equals(_addressCity, value, StringComparison.Ordinal)) return;
                _addressCity = value;
                OnPropertyChanged(new PropertyChangedEventArgs("AddressCity"));
            }
        }

        public string AddressRegion
        {
            get { return _addressRegion; }
            set
            {
                if (string.Equals(_addressRegion, value, StringComparison.Ordinal)) return;
                _addressRegion = value;
                OnPropertyChanged(new PropertyChangedEventArgs("AddressRegion"));
            }
        }

        public string AddressPostalCode
        {
            get { return _addressPostalCode; }
            set
            {
                if (string.Equals(_addressPostalCode, value, StringComparison.Ordinal)) return;
                _addressPostalCode = value;
                OnPropertyChanged(new PropertyChangedEventArgs("AddressPostalCode"));
            }
        }

        /// <summary>
        /// Handlers run synchronously on the setter's thread after the field is stored.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            // Reading the delegate once through ?. skips the call when no one has subscribed and
            // avoids a null reference if the last handler leaves between check and invoke.
            PropertyChanged?.Invoke(this, eventArgs);
        }
    }
}
