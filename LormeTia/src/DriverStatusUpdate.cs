/*
 * Represents one driver status record as an entity whose properties raise PropertyChanged when
 * their value changes. Id is marked as the key, and the properties from UserId through Statistics
 * are ordinary mapped data; every property tagged NotMapped is a string that exists only in memory
 * and is left out of the database mapping. Each setter returns early when the new value equals the
 * stored one, using ordinal comparison for strings and value equality for the other types;
 * otherwise it stores the value and raises an event named through nameof, so renames keep the
 * event name in step. Unlike DriverStatistics, no setter updates another property, so each figure
 * and its Text form are set independently.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Diagnostics;

namespace LormeTia
{
    public class DriverStatusUpdate : INotifyPropertyChanged
    {
        /// <summary>
        /// Every statistic field here is a string, even where the matching DriverStatistics member
        /// is numeric, so any conversion happens outside this class.
        /// </summary>
        private int id;
        private int userId;
        private string userName;
        private string storeId;
        private string merchantId;
        private DateTime timeDateStamp;
        private Guid rowGuid;
        private string status;
        private bool isAvailable;
        private string notes;
        private string statistics;
        private string averageOrderTotal;
        private string averageTurnaround;
        private string businessDayCount;
        private string businessDayTotal;
        private string currentCount;
        private string currentCountText;
        private string currentTotal;
        private string currentTotalText;
        private string businessDayTotalText;
        private string averageOrderTotalText;
        private string averageTurnaroundText;
        private string isAvailableText;

        /// <summary>
        /// Key marks Id as the entity's primary key in the data-annotation mapping.
        /// </summary>
        [Key()]
        public int Id
        {
            get
            {
                return id;
            }
            set
            {
                if (id == value)
                    return;
                id = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Id)));
            }
        }
        
        /// <summary>
        /// UserId is a plain int that is not checked against anything; it is zero until assigned.
        /// </summary>
        public int UserId
        {
            get
            {
                return userId;
            }
            set
            {
                if (userId == value)
                    return;
                userId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(UserId)));
            }
        }
   
        public string UserName
        {
            get
            {
                return userName;
            }
            set
            {
                // Ordinal comparison is case-sensitive, so a change only in letter case counts as
                // a change and raises the event.
                if (string.Equals(userName, value, StringComparison.Ordinal))
                    return;
                userName = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(UserName)));
            }
        }
        
        /// <summary>
        /// StoreId and MerchantId are strings, so leading zeros and surrounding spaces are kept and
        /// compared exactly.
        /// </summary>
        public string StoreId
        {
            get
            {
                return storeId;
            }
            set
            {
                if (string.Equals(storeId, value, StringComparison.Ordinal))
                    return;
                storeId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(StoreId)));
            }
        }
        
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
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(MerchantId)));
            }
        }
        
        /// <summary>
        /// DateTime equality compares ticks and ignores Kind, so assigning the same instant
        /// labelled Local instead of Utc counts as unchanged: the stored value keeps its old Kind
        /// and no event fires.
        /// </summary>
        public DateTime TimeDateStamp
        {
            get
            {
                return timeDateStamp;

            }
            set
            {
                if (DateTime.Equals(timeDateStamp, value))
                    return;
                timeDateStamp = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(TimeDateStamp)));
                
            }
        }
        
        /// <summary>
        /// Guids are compared by value, so assigning a Guid with an identical value counts as
        /// unchanged.
        /// </summary>
        public Guid RowGuid
        {
            get
            {
                return rowGuid;
            }
            set
            {
                if (rowGuid == value)
                    return;
                rowGuid = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(RowGuid)));
            }
        }
        
        /// <summary>
        /// Status is free text with no fixed set of values enforced here; any string, including
        /// null, is accepted.
        /// </summary>
        public string Status
        {
            get
            {
                return status;
            }
            set
            {
                if (string.Equals(status, value, StringComparison.Ordinal))
                    return;
                status = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Status)));
            }
        }
        
        /// <summary>
        /// IsAvailable is a mapped bool, and this class never derives the unmapped IsAvailableText
        /// string from it; a caller that flips IsAvailable must also set IsAvailableText if a view
        /// shows that text.
        /// </summary>
        public bool IsAvailable
        {
            get
            {
                return isAvailable;
            }
            set
            {
                if (isAvailable == value)
                    return;
                isAvailable = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IsAvailable)));
            }
        }
        
        public string Notes
        {
            get
            {
                return notes;
            }
            set
            {
                if (string.Equals(notes, value, StringComparison.Ordinal))
                    return;
                notes = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Notes)));
            }
        }
        
        /// <summary>
        /// Statistics is a mapped string stored as given; this class does not fill the unmapped
        /// statistic properties below from it.
        /// </summary>
        public string Statistics
        {
            get
            {
                return statistics;
            }
            set
            {
                if (string.Equals(statistics, value, StringComparison.Ordinal))
                    return;
                statistics = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Statistics)));
            }
        }

        /// <summary>
        /// NotMapped keeps this property and the others tagged with it out of the persisted
        /// columns, so they read null after the entity is reloaded until a caller fills them again.
        /// </summary>
        [NotMapped()]
        public string AverageOrderTotal
        {
            get
            {
                return averageOrderTotal;
            }
            set
            {
                if (string.Equals(averageOrderTotal, value, StringComparison.Ordinal))
                    return;
                averageOrderTotal = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(AverageOrderTotal)));
            }
        }

        [NotMapped()]
        public string AverageTurnaround
        {
            get
            {
                return averageTurnaround;
            }
            set
            {
                if (string.Equals(averageTurnaround, value, StringComparison.Ordinal))
                    return;
                averageTurnaround = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(AverageTurnaround)));
            }
        }
        /// <summary>
        /// The count is held as a string rather than an int, so comparison is textual: "05" and "5"
        /// are different values and switching between them raises an event.
        /// </summary>
        [NotMapped()]
        public string BusinessDayCount
        {
            get
            {
                return businessDayCount;
            }
            set
            {
                if (string.Equals(businessDayCount, value, StringComparison.Ordinal))
                    return;
                businessDayCount = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(BusinessDayCount)));
            }
        }
        [NotMapped()]
        public string BusinessDayTotal
        {
            get
            {
                return businessDayTotal;
            }
            set
            {
                if (string.Equals(businessDayTotal, value, StringComparison.Ordinal))
                    return;
                businessDayTotal = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(BusinessDayTotal)));
            }
        }
        [NotMapped()]
        public string CurrentCount
        {
            get
            {
                return currentCount;
            }
            set
            {
                if (string.Equals(currentCount, value, StringComparison.Ordinal))
                    return;
                currentCount = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(CurrentCount)));
            }
        }
        [NotMapped()]
        public string CurrentCountText
        {
            get
            {
                return currentCountText;
            }
            set
            {
                if (string.Equals(currentCountText, value, StringComparison.Ordinal))
                    return;
                currentCountText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(CurrentCountText)));
            }
        }

        /// <summary>
        /// CurrentTotal and CurrentTotalText are separate strings with no link, so setting one
        /// leaves the other as it was.
        /// </summary>
        [NotMapped()]
        public string CurrentTotal
        {
            get
            {
                return currentTotal;
            }
            set
            {
                if (string.Equals(currentTotal, value, StringComparison.Ordinal))
                    return;
                currentTotal = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(CurrentTotal)));
            }
        }
        [NotMapped()]
        public string CurrentTotalText
        {
            get
            {
                return currentTotalText;
            }
            set
            {
                if (string.Equals(currentTotalText, value, StringComparison.Ordinal))
                    return;
                currentTotalText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(CurrentTotalText)));
            }
        }
        [NotMapped()]
        public string BusinessDayTotalText
        {
            get
            {
                return businessDayTotalText;
            }
            set
            {
                if (string.Equals(businessDayTotalText, value, StringComparison.Ordinal))
                    return;
                businessDayTotalText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(BusinessDayTotalText)));
            }
        }
        [NotMapped()]
        public string AverageOrderTotalText
        {
            get
            {
                return averageOrderTotalText;
            }
            set
            {
                if (string.Equals(averageOrderTotalText, value, StringComparison.Ordinal))
                    return;
                averageOrderTotalText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(AverageOrderTotalText)));
            }
        }
        [NotMapped()]
        public string AverageTurnaroundText
        {
            get
            {
                return averageTurnaroundText;
            }
            set
            {
                if (string.Equals(averageTurnaroundText, value, StringComparison.Ordinal))
                    return;
                averageTurnaroundText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(AverageTurnaroundText)));
            }
        }
        /// <summary>
        /// Unlike IsAvailable, which defaults to false, this string reads null until a caller
        /// assigns text.
        /// </summary>
        [NotMapped()]
        public string IsAvailableText
        {
            get
            {
                return isAvailableText;
            }
            set
            {
                if (string.Equals(isAvailableText, value, StringComparison.Ordinal))
                    return;
                isAvailableText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IsAvailableText)));
            }
        }

        /// <summary>
        /// DebuggerNonUserCode makes the debugger step over this method by default. The handler is
        /// copied to a local before the null check, so the check and the call use the same delegate
        /// even if a subscriber detaches between them.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCode("PropertyChanged.Fody", "4.1.0.0")]
        [DebuggerNonUserCode()]
        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            var eventHandler = this.PropertyChanged;
            if (eventHandler != null)
            {
                eventHandler(this, eventArgs);
            }

        }
        /// <summary>
        /// The standard INotifyPropertyChanged event; it stays null until a handler subscribes,
        /// which is why OnPropertyChanged checks it first.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
    }
}
