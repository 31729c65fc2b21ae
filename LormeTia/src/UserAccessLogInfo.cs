/*
 * Holds one log entry both as raw values (ids, ticket and station numbers, a timestamp) and as
 * ready-made text, and raises PropertyChanged when any of them changes. Each property of
 * UserAccessLogInfo compares the new value with its field, ordinally for strings, and only on a
 * difference stores it and notifies. The raw and text forms are separate fields that nothing here
 * keeps in step. UserLoginStatus beside it is a plain pair of user id and status with no change
 * notification.
 */
using System;
using System.ComponentModel;

namespace LormeTia
{
    /// <summary>
    /// Reference class - Class is not the same as Database table class
    /// </summary>
    public class UserAccessLogInfo : INotifyPropertyChanged
    {
        /// <summary>
        /// ActionID and ActionText are stored independently. Setting the id never fills in the
        /// text, so callers must assign both to keep a row consistent.
        /// </summary>
        private int _actionId;

        private string _actionText;

        /// <summary>
        /// DateTimeText is not produced from TimeDateStamp. A changed stamp leaves the old text in
        /// place until the text is assigned too.
        /// </summary>
        private string _dateTimeText;

        /// <summary>
        /// EmployeeActionsLogID and LogIDText form another id and text pair with no link between
        /// them.
        /// </summary>
        private int _employeeActionsLogId;

        private string _logIdText;

        private string _orderIdText;

        private int _posStationId;

        private string _stationIdText;

        private int _ticketId;

        private DateTime _timeDateStamp;

        private int _userId;

        private string _userNameText;

        public int ActionID
        {
            get
            {
                return _actionId;
            }
            set
            {
                if (_actionId != value)
                {
                    _actionId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ActionID)));
                }
            }
        }

        public string ActionText
        {
            get
            {
                return _actionText;
            }
            set
            {
                // Under ordinal comparison, changing null to an empty string, or "Abc" to "abc",
                // counts as a change, while null over null does not.
                if (!string.Equals(_actionText, value, StringComparison.Ordinal))
                {
                    _actionText = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ActionText)));
                }
            }
        }

        public string DateTimeText
        {
            get
            {
                return _dateTimeText;
            }
            set
            {
                if (!string.Equals(_dateTimeText, value, StringComparison.Ordinal))
                {
                    _dateTimeText = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(DateTimeText)));
                }
            }
        }

        public int EmployeeActionsLogID
        {
            get
            {
                return _employeeActionsLogId;
            }
            set
            {
                if (_employeeActionsLogId != value)
                {
                    _employeeActionsLogId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(EmployeeActionsLogID)));
                }
            }
        }

        public string LogIDText
        {
            get
            {
                return _logIdText;
            }
            set
            {
                if (!string.Equals(_logIdText, value, StringComparison.Ordinal))
                {
                    _logIdText = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(LogIDText)));
                }
            }
        }

        public string OrderIdText
        {
            get
            {
                return _orderIdText;
            }
            set
            {
                if (!string.Equals(_orderIdText, value, StringComparison.Ordinal))
                {
                    _orderIdText = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(OrderIdText)));
                }
            }
        }

        /// <summary>
        /// PosStationId and StationIDText follow the same pattern: a number and a string, each set
        /// and reported on its own.
        /// </summary>
        public int PosStationId
        {
            get
            {
                return _posStationId;
            }
            set
            {
                if (_posStationId != value)
                {
                    _posStationId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(PosStationId)));
                }
            }
        }

        public string StationIDText
        {
            get
            {
                return _stationIdText;
            }
            set
            {
                if (!string.Equals(_stationIdText, value, StringComparison.Ordinal))
                {
                    _stationIdText = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(StationIDText)));
                }
            }
        }

        public int TicketId
        {
            get
            {
                return _ticketId;
            }
            set
            {
                if (_ticketId != value)
                {
                    _ticketId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(TicketId)));
                }
            }
        }

        public DateTime TimeDateStamp
        {
            get
            {
                return _timeDateStamp;
            }
            set
            {
                // DateTime.Equals compares ticks only and ignores Kind. Replacing a local stamp
                // with a UTC stamp of the same ticks raises no event and keeps the old Kind.
                if (!DateTime.Equals(_timeDateStamp, value))
                {
                    _timeDateStamp = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(TimeDateStamp)));
                }
            }
        }

        public int UserId
        {
            get
            {
                return _userId;
            }
            set
            {
                if (_userId != value)
                {
                    _userId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(UserId)));
                }
            }
        }

        public string UserNameText
        {
            get
            {
                return _userNameText;
            }
            set
            {
                if (!string.Equals(_userNameText, value, StringComparison.Ordinal))
                {
                    _userNameText = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(UserNameText)));
                }
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            PropertyChangedEventHandler propertyChangedEventHandler = PropertyChanged;
            if (!(propertyChangedEventHandler is null))
            {
                // Invoke runs each attached handler in turn on the caller's thread. An exception
                // from a handler propagates out of the setter after the field has already been
                // updated.
                propertyChangedEventHandler.Invoke(this, eventArgs);
            }
        }
    }

    /// <summary>
    /// Unlike the class above, UserLoginStatus has auto-properties with no change notification, so
    /// listeners are not told of later assignments to UserId or UserStatus.
    /// </summary>
    public class UserLoginStatus
    {
        public int UserId { get; set; }

        public Enums.UserStatus UserStatus { get; set; }
    }
}
