/*
 * Holds a pre-auth status record that tells listeners through PropertyChanged whenever one of its
 * properties changes. Each setter compares the new value with its backing field and returns early
 * when they match, so an event means a real change. The constructor gives every instance a fresh
 * RowGuid and starts IsSynced at false.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class OrderPreAuthStatus : INotifyPropertyChanged
    {
        private int _transactionId;
        private int _transactionTypeId;
        private Guid _rowGuid;
        private bool? _isSynced;
        private string _storeId;

        public OrderPreAuthStatus()
        {
             // Assigning through the setters does raise events, but no handler can be attached
             // while the constructor runs.
             RowGuid = Guid.NewGuid();
             IsSynced = false;


        }
       
        public int TransactionId
        {
            get { return _transactionId; }
            set
            {
                if (_transactionId == value) return;
                _transactionId = value;
                OnPropertyChanged(nameof(TransactionId));
            }
        }

        /// <summary>
        /// Type of pre-auth
        /// </summary>
        public int TransactionTypeId
        {
            get { return _transactionTypeId; }
            set
            {
                if (_transactionTypeId == value) return;
                _transactionTypeId = value;
                OnPropertyChanged(nameof(TransactionTypeId));
            }
        }

     
      

        public Guid RowGuid
        {
            get { return _rowGuid; }
            set
            {
                if (_rowGuid == value) return;
                _rowGuid = value;
                OnPropertyChanged(nameof(RowGuid));
            }
        }

        public bool? IsSynced
        {
            get { return _isSynced; }
            set
            {
                // Lifted equality on bool? treats null as equal to null, while a change from false
                // to null still raises an event.
                if (_isSynced == value) return;
                _isSynced = value;
                OnPropertyChanged(nameof(IsSynced));
            }
        }

        /// <summary>
        /// NotMapped keeps StoreId out of the persisted columns.
        /// </summary>
        [NotMapped]
        public string StoreId
        {
            get { return _storeId; }
            set
            {
                // Ordinal comparison treats "abc" and "ABC" as different values.
                if (string.Equals(_storeId, value, StringComparison.Ordinal)) return;
                _storeId = value;
                OnPropertyChanged(nameof(StoreId));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string propertyName)
        {
            // The delegate is copied to a local first, so a handler removed after the null check
            // cannot cause a null call.
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
            {
                handler(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
