/*
 * Carries a set of ids, flags, one double, a timestamp and several string fields, and raises
 * PropertyChanged whenever a setter stores a value different from the one held. Each setter
 * compares with its backing field, returns early on equality, stores the value, and then passes a
 * new PropertyChangedEventArgs to OnPropertyChanged. No property depends on another. Id fields and
 * their matching text fields, such as ManagerID and ManagerNameText, are set independently, so
 * keeping them consistent is up to the caller. IconPathData here is a plain string with no link to
 * any other property.
 */
using System.ComponentModel;

namespace LormeTia
{
    public class EndShiftLogInfo : INotifyPropertyChanged
    {
        private bool _archived;
        public bool Archived
        {
            get => _archived;
            set
            {
                // Bool properties start false, so setting false on a new object raises nothing.
                if (_archived == value)
                    return;
                _archived = value;
                // A fresh PropertyChangedEventArgs is built on each change. The name comes from
                // nameof, so renaming the property keeps the event name in step.
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Archived)));
            }
        }

        private int _cashDrawerId;
        public int CashDrawerId
        {
            get => _cashDrawerId;
            set
            {
                // Int properties start at 0, so a new object given 0 raises nothing.
                if (_cashDrawerId == value)
                    return;
                _cashDrawerId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(CashDrawerId)));
            }
        }

        private double _depositsOffset;
        public double DepositsOffset
        {
            get => _depositsOffset;
            set
            {
                // Double == treats NaN as unequal to itself, so assigning NaN again raises the
                // event every time. 0.0 and -0.0 compare equal, so switching between them is
                // dropped and the stored sign of zero stays as it was.
                if (_depositsOffset == value)
                    return;
                _depositsOffset = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(DepositsOffset)));
            }
        }

        private string _depositsOffsetText;
        public string DepositsOffsetText
        {
            get => _depositsOffsetText;
            set
            {
                // Ordinal comparison is case-sensitive, culture-independent and treats two nulls
                // as equal. For example, "5.00" to "5.0" raises the event, while null to null does
                // not. The same rule holds for every string property in this class.
                if (string.Equals(_depositsOffsetText, value, System.StringComparison.Ordinal))
                    return;
                _depositsOffsetText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(DepositsOffsetText)));
            }
        }

        private string _employeeTypeText;
        public string EmployeeTypeText
        {
            get => _employeeTypeText;
            set
            {
                if (string.Equals(_employeeTypeText, value, System.StringComparison.Ordinal))
                    return;
                _employeeTypeText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(EmployeeTypeText)));
            }
        }

        private int _endShiftLogId;
        public int EndShiftLogID
        {
            get => _endShiftLogId;
            set
            {
                if (_endShiftLogId == value)
                    return;
                _endShiftLogId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(EndShiftLogID)));
            }
        }

        private string _iconPathData;
        public string IconPathData
        {
            get => _iconPathData;
            set
            {
                // No setter in this class assigns IconPathData; it changes only when a caller sets
                // it.
                if (string.Equals(_iconPathData, value, System.StringComparison.Ordinal))
                    return;
                _iconPathData = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IconPathData)));
            }
        }

        private bool _isDriver;
        public bool IsDriver
        {
            get => _isDriver;
            set
            {
                if (_isDriver == value)
                    return;
                _isDriver = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IsDriver)));
            }
        }

        private string _logIdText;
        public string LogIDText
        {
            get => _logIdText;
            set
            {
                if (string.Equals(_logIdText, value, System.StringComparison.Ordinal))
                    return;
                _logIdText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(LogIDText)));
            }
        }

        private int _managerId;
        public int ManagerID
        {
            get => _managerId;
            set
            {
                if (_managerId == value)
                    return;
                _managerId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ManagerID)));
            }
        }

        private string _managerNameText;
        public string ManagerNameText
        {
            get => _managerNameText;
            set
            {
                if (string.Equals(_managerNameText, value, System.StringComparison.Ordinal))
                    return;
                _managerNameText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ManagerNameText)));
            }
        }

        private int _posStationId;
        public int PosStationId
        {
            get => _posStationId;
            set
            {
                if (_posStationId == value)
                    return;
                _posStationId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(PosStationId)));
            }
        }

        private string _stationDrawerText;
        public string StationDrawerText
        {
            get => _stationDrawerText;
            set
            {
                if (string.Equals(_stationDrawerText, value, System.StringComparison.Ordinal))
                    return;
                _stationDrawerText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(StationDrawerText)));
            }
        }

        private string _textReport;
        public string TextReport
        {
            get => _textReport;
            set
            {
                if (string.Equals(_textReport, value, System.StringComparison.Ordinal))
                    return;
                _textReport = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(TextReport)));
            }
        }

        private System.DateTime _timeDateStamp;
        public System.DateTime TimeDateStamp
        {
            get => _timeDateStamp;
            set
            {
                // DateTime.Equals compares ticks only and ignores Kind. The same instant with a
                // different Kind raises no event and leaves the stored Kind unchanged.
                if (System.DateTime.Equals(_timeDateStamp, value))
                    return;
                _timeDateStamp = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(TimeDateStamp)));
            }
        }

        private string _timeDateStampText;
        public string TimeDateStampText
        {
            get => _timeDateStampText;
            set
            {
                if (string.Equals(_timeDateStampText, value, System.StringComparison.Ordinal))
                    return;
                _timeDateStampText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(TimeDateStampText)));
            }
        }

        private int _userId;
        public int UserId
        {
            get => _userId;
            set
            {
                if (_userId == value)
                    return;
                _userId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(UserId)));
            }
        }

        private string _userNameText;
        public string UserNameText
        {
            get => _userNameText;
            set
            {
                // UserNameText is stored independently of UserId; neither setter updates the
                // other.
                if (string.Equals(_userNameText, value, System.StringComparison.Ordinal))
                    return;
                _userNameText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(UserNameText)));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Not virtual, so a derived class cannot override how these setters notify, though it can
        /// call this with its own args. ?.Invoke does nothing when no handler is attached.
        /// </summary>
        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            PropertyChanged?.Invoke(this, eventArgs);
        }
    }
}
