/*
 * Holds a customer's id, name, email, a checked flag, a one-time-use flag and a
 * CustomerStatisticsInfo object, and raises PropertyChanged when a setter receives a different
 * value. The constructor creates a fresh statistics object through the Statistics setter inside a
 * try block. A failure there is passed to ErrorLog.WriteErrorLog and the instance is still
 * returned.
 */
using System;
using System.ComponentModel;
using PropertyChanged;
using SettingsHelpers;

namespace LormeTia
{
    public class CustomerNameEmailInfo : INotifyPropertyChanged
    {
        private int _customerId;
        private string _customerName;
        private string _email;
        private bool _isChecked;
        private bool _isOneTimeUse;
        private CustomerStatisticsInfo _statistics;

        /// <summary>
        /// If creating the statistics object throws, the exception is logged and swallowed and
        /// Statistics stays null, so callers should not assume it is set.
        /// </summary>
        public CustomerNameEmailInfo()
        {
            try
            {
                // Going through the setter raises PropertyChanged, but no handler can be attached
                // yet, so the event call does nothing.
                Statistics = new CustomerStatisticsInfo();
            }
            catch (Exception ex)
            {
                ErrorLog.WriteErrorLog(ex);
            }
        }

        public int CustomerId
        {
            get { return _customerId; }
            set
            {
                if (_customerId == value) return;
                _customerId = value;
                OnPropertyChanged(new PropertyChangedEventArgs("CustomerId"));
            }
        }

        public string CustomerName
        {
            get { return _customerName; }
            set
            {
                if (string.Equals(_customerName, value, StringComparison.Ordinal)) return;
                _customerName = value;
                OnPropertyChanged(new PropertyChangedEventArgs("CustomerName"));
            }
        }

        public string Email
        {
            get { return _email; }
            set
            {
                if (string.Equals(_email, value, StringComparison.Ordinal)) return;
                _email = value;
                OnPropertyChanged(new PropertyChangedEventArgs("Email"));
            }
        }

        public bool IsChecked
        {
            get { return _isChecked; }
            set
            {
                // Toggling true to false or back raises the event; assigning the current state
                // again does not.
                if (_isChecked == value) return;
                _isChecked = value;
                OnPropertyChanged(new PropertyChangedEventArgs("IsChecked"));
            }
        }

        public bool IsOneTimeUse
        {
            get { return _isOneTimeUse; }
            set
            {
                if (_isOneTimeUse == value) return;
                _isOneTimeUse = value;
                OnPropertyChanged(new PropertyChangedEventArgs("IsOneTimeUse"));
            }
        }

        public CustomerStatisticsInfo Statistics
        {
            get { return _statistics; }
            set
            {
                // Static object.Equals: the same instance, or null with null, means no change, and
                // one null side means a change. Otherwise CustomerStatisticsInfo's own Equals
                // decides, so under reference equality a new object with identical numbers still
                // raises the event.
                if (Equals(_statistics, value)) return;
                _statistics = value;
                OnPropertyChanged(new PropertyChangedEventArgs("Statistics"));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            PropertyChanged?.Invoke(this, eventArgs);
        }
    }
}
