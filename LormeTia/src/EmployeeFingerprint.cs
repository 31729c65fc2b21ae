/*
 * Holds one employee fingerprint record: the user and creator ids, a timestamp, a finger position,
 * the fingerprint as an XML string, a row GUID and a sync flag, plus two properties kept out of
 * the database mapping. Each setter compares the new value with the stored one and returns early
 * when they are equal. Otherwise it stores the value and calls the string overload of
 * OnPropertyChanged, which wraps the name in event args and passes them to the args overload that
 * raises PropertyChanged.
 */
using CommunityToolkit.Mvvm.ComponentModel;
using PropertyChanged;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Runtime.CompilerServices;


namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    
    public partial class EmployeeFingerprint : INotifyPropertyChanged
    {
        public EmployeeFingerprint()
        {
            // Each new instance starts with a fresh random GUID; assigning RowGuid later replaces
            // it and raises PropertyChanged because the values differ.
            RowGuid = System.Guid.NewGuid();
            // A new record starts as false rather than null, though the setter still accepts null.
            IsSynced = false;
        }
        private int _employeeFingerprintId;
        private int? _userId;
        private int? _createdByUserId;
        private System.DateTime? _timeDateStamp;
        private int? _fingerPosition;
        private string _xmlFingerprint;
        private System.Guid _rowGuid;
        private bool? _isSynced;
        private string _storeId;
        private string _fingerPositionText;
        #region _employeeFingerprintId
        public int EmployeeFingerprintId
         {
            get
            {
                return this._employeeFingerprintId;
            }
            set
            {
                // Assigning the value already held raises no event, so listeners only hear about
                // real changes.
                if (this._employeeFingerprintId == value) return;
                this._employeeFingerprintId = value;
                this.OnPropertyChanged("EmployeeFingerprintId");
            }
        }
        #endregion
        #region _userId
        public int? UserId
         {
            get
            {
                return this._userId;
            }
            set
            {
                // For int? the comparison treats null and null as equal, so setting null twice
                // raises once at most.
                if (this._userId == value) return;
                this._userId = value;
                this.OnPropertyChanged("UserId");
            }
        }
        #endregion
        #region _createdByUserId
        public int? CreatedByUserId
         {
            get
            {
                return this._createdByUserId;
            }
            set
            {
                if (this._createdByUserId == value) return;
                this._createdByUserId = value;
                this.OnPropertyChanged("CreatedByUserId");
            }
        }
        #endregion
        #region _timeDateStamp
        /// <summary>
        /// Maps the property to a SQL Server datetime2 column, whose date range starts at year 1
        /// rather than 1753 as with datetime.
        /// </summary>
        [Column(TypeName = "datetime2")]
        public System.DateTime? TimeDateStamp
         {
            get
            {
                return this._timeDateStamp;
            }
            set
            {
                if (this._timeDateStamp == value) return;
                this._timeDateStamp = value;
                this.OnPropertyChanged("TimeDateStamp");
            }
        }
        #endregion
        #region _fingerPosition
        public int? FingerPosition
         {
            get
            {
                return this._fingerPosition;
            }
            set
            {
                if (this._fingerPosition == value) return;
                this._fingerPosition = value;
                this.OnPropertyChanged("FingerPosition");
            }
        }
        #endregion
        #region _xmlFingerprint
        public string XMLFingerprint
         {
            get
            {
                return this._xmlFingerprint;
            }
            set
            {
                // String equality compares contents, so an equal but separate string raises
                // nothing, while null and an empty string count as different and do raise.
                if (this._xmlFingerprint == value) return;
                this._xmlFingerprint = value;
                this.OnPropertyChanged("XMLFingerprint");
            }
        }
        #endregion
        #region _rowGuid
        public System.Guid RowGuid
         {
            get
            {
                return this._rowGuid;
            }
            set
            {
                if (this._rowGuid == value) return;
                this._rowGuid = value;
                this.OnPropertyChanged("RowGuid");
            }
        }
        #endregion
        #region _isSynced
        public bool? IsSynced
         {
            get
            {
                return this._isSynced;
            }
            set
            {
                // Null and false count as different, so setting false on a null flag stores it and
                // raises an event.
                if (this._isSynced == value) return;
                this._isSynced = value;
                this.OnPropertyChanged("IsSynced");
            }
        }
        #endregion
        #region StoreId
        /// <summary>
        /// NotMapped leaves this out of the database mapping, so the value lives only in memory and
        /// is not persisted.
        /// </summary>
        [NotMapped]
         public string StoreId   
         {
             get
             {
                 return this._storeId;
             }
             set
             {
                 if (this._storeId == value) return;
                 this._storeId = value;
                 this.OnPropertyChanged("StoreId");
             }
         }
         #endregion
        #region FingerPositionText
        /// <summary>
        /// Also unmapped, and nothing in this class ties it to FingerPosition, so changing one
        /// leaves the other unchanged.
        /// </summary>
        [NotMapped]
         public string FingerPositionText   
         {
             get
             {
                 return this._fingerPositionText;
             }
             set
             {
                 if (this._fingerPositionText == value) return;
                 this._fingerPositionText = value;
                 this.OnPropertyChanged("FingerPositionText");
             }
         }
         #endregion
	
         #region INotifyPropertyChanged Members
		
        public event PropertyChangedEventHandler PropertyChanged;
        protected virtual void OnPropertyChanged(string propertyName)
        {
            // A new args object is built on each call, even when nobody is subscribed.
            this.OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs(propertyName));
        }
        protected virtual void OnPropertyChanged(System.ComponentModel.PropertyChangedEventArgs eventArgs)
        {
            // Copying the delegate to a local first means a handler removed between the null check
            // and the call cannot cause a null invocation.
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if (propertyChanged != null)
            {
                propertyChanged(this, eventArgs);
            }
        }
        #endregion
    } // End Class
}    
