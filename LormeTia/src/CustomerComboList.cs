/*
 * Holds one customer's id, first and last name and phone number, and raises PropertyChanged with
 * the property's name whenever a setter receives a value different from the stored one.
 */
using System;
using System.ComponentModel;
using PropertyChanged;

namespace LormeTia
{
    public class CustomerComboList : INotifyPropertyChanged
    {
        private int _customerDetailId;
        private string _firstName;
        private string _lastName;
        private string _phoneNumber;

        public int CustomerDetailsId
        {
            get { return _customerDetailId; }
            set
            {
                if (_customerDetailId == value) return;
                _customerDetailId = value;
                // The raised name is "CustomerDetailsId", the property's name, not the backing
                // field's; bindings must use the property name.
                OnPropertyChanged(new PropertyChangedEventArgs("CustomerDetailsId"));
            }
        }

        public string FirstName
        {
            get { return _firstName; }
            set
            {
                // Ordinal and case-sensitive: null to null is no change, null to an empty string
                // is one.
                if (string.Equals(_firstName, value, StringComparison.Ordinal)) return;
                _firstName = value;
                OnPropertyChanged(new PropertyChangedEventArgs("FirstName"));
            }
        }

        public string LastName
        {
            get { return _lastName; }
            set
            {
                if (string.Equals(_lastName, value, StringComparison.Ordinal)) return;
                _lastName = value;
                OnPropertyChanged(new PropertyChangedEventArgs("LastName"));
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

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            // Does nothing while no handler is attached, so setting values before any binding
            // costs only the compare and store.
            PropertyChanged?.Invoke(this, eventArgs);
        }
    }
}
