/*
 * Pairs an integer transaction id with a settled flag. It raises PropertyChanged for either one
 * only when the assigned value differs from the stored one.
 */
using System.ComponentModel;

namespace LormeTia
{
    /// <summary>
    /// Reference class - Class is not the same as Database table class
    /// </summary>
    public class TransactionStatus : INotifyPropertyChanged
    {
        private int _transactionId;

        /// <summary>
        /// A new instance starts unsettled with id 0. The two values are independent, so changing
        /// TransactionId leaves IsSettled as it was.
        /// </summary>
        private bool _isSettled;

        public int TransactionId
        {
            get
            {
                return _transactionId;
            }
            set
            {
                if (_transactionId != value)
                {
                    _transactionId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(TransactionId)));
                }
            }
        }

        public bool IsSettled
        {
            get
            {
                return _isSettled;
            }
            set
            {
                if (_isSettled != value)
                {
                    _isSettled = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(IsSettled)));
                }
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            // The delegate is copied to a local before the null check, so the check and the call
            // both use the same handler list.
            PropertyChangedEventHandler propertyChangedEventHandler = PropertyChanged;
            if (!(propertyChangedEventHandler is null))
            {
                propertyChangedEventHandler(this, eventArgs);
            }
        }
    }
}
