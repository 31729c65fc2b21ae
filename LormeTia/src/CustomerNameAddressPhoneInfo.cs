/*
 * Holds a customer's id, name, street address and phone as notifying properties; each setter skips
 * equal values and otherwise stores the new one and raises PropertyChanged under the property's
 * name.
 */
using System;
using System.ComponentModel;
using PropertyChanged;

namespace LormeTia
{
    public class CustomerNameAddressPhoneInfo : INotifyPropertyChanged
    {
        private int _customerId;
        private string _name;
        private string _addressStreet;
        private string _phone;

        public int CustomerId
        {
            get { return _customerId; }
            set
            {
                // Integer equality: assigning the id it already holds raises nothing, so reloading
                // the same customer produces no id notification.
                if (_customerId == value) return;
                _customerId = value;
                OnPropertyChanged(new PropertyChangedEventArgs("CustomerId"));
            }
        }

        public string Name
        {
            get { return _name; }
            set
            {
                // Name is one combined string with no splitting or trimming, so "A B" and "A B "
                // count as different values.
                if (string.Equals(_name, value, StringComparison.Ordinal)) return;
                _name = value;
                OnPropertyChanged(new PropertyChangedEventArgs("Name"));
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

        public string Phone
        {
            get { return _phone; }
            set
            {
                if (string.Equals(_phone, value, StringComparison.Ordinal)) return;
                _phone = value;
                OnPropertyChanged(new PropertyChangedEventArgs("Phone"));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            // Handlers run on the setter's thread before it returns.
            PropertyChanged?.Invoke(this, eventArgs);
        }
    }
}
