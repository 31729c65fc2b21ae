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
            // Every instance, including one Entity Framework loads, gets a fresh RowGuid and
            // IsSynced false here; a loaded row's stored values then replace them, so only newly
            // created records keep these defaults.
            RowGuid = System.Guid.NewGuid();
            IsSynced = false;
        }
        private int enumEmployeeFingerprintId;
        private int? enumUserId;
        private int? enumCreatedByUserId;
        private System.DateTime? enumTimeDateStamp;
        private int? enumFingerPosition;
        private string enumXMLFingerprint;
        private System.Guid enumRowGuid;
        private bool? enumIsSynced;
        private string enumStoreId;
        private string enumFingerPositionText;
        #region enumEmployeeFingerprintId
        public int EmployeeFingerprintId
         {
            get
            {
                return this.enumEmployeeFingerprintId;
            }
            set
            {
                // Assigning the current value returns early and raises no event, so listeners only
                // hear about real changes. Strings and nullables compare by value, and null equals
                // null.
                if (this.enumEmployeeFingerprintId == value) return;
                this.enumEmployeeFingerprintId = value;
                // The literal must match the property name exactly; renaming the property without
                // this string leaves bindings listening for a name that is never raised.
                this.OnPropertyChanged("EmployeeFingerprintId");
            }
        }
        #endregion
        #region enumUserId
        public int? UserId
         {
            get
            {
                return this.enumUserId;
            }
            set
            {
                if (this.enumUserId == value) return;
                this.enumUserId = value;
                this.OnPropertyChanged("UserId");
            }
        }
        #endregion
        #region enumCreatedByUserId
        public int? CreatedByUserId
         {
            get
            {
                return this.enumCreatedByUserId;
            }
            set
            {
                if (this.enumCreatedByUserId == value) return;
                this.enumCreatedByUserId = value;
                this.OnPropertyChanged("CreatedByUserId");
            }
        }
        #endregion
        #region enumTimeDateStamp
        /// <summary>
        /// datetime2 keeps the full .NET DateTime range, so DateTime.MinValue is stored rather than
        /// falling outside SQL datetime's range.
        /// </summary>
        [Column(TypeName = "datetime2")]
        public System.DateTime? TimeDateStamp
         {
            get
            {
                return this.enumTimeDateStamp;
            }
            set
            {
                if (this.enumTimeDateStamp == value) return;
                this.enumTimeDateStamp = value;
                this.OnPropertyChanged("TimeDateStamp");
            }
        }
        #endregion
        #region enumFingerPosition
        public int? FingerPosition
         {
            get
            {
                return this.enumFingerPosition;
            }
            set
            {
                if (this.enumFingerPosition == value) return;
                this.enumFingerPosition = value;
                this.OnPropertyChanged("FingerPosition");
            }
        }
        #endregion
        #region enumXMLFingerprint
        public string XMLFingerprint
         {
            get
            {
                return this.enumXMLFingerprint;
            }
            set
            {
                if (this.enumXMLFingerprint == value) return;
                this.enumXMLFingerprint = value;
                this.OnPropertyChanged("XMLFingerprint");
            }
        }
        #endregion
        #region enumRowGuid
        public System.Guid RowGuid
         {
            get
            {
                return this.enumRowGuid;
            }
            set
            {
                if (this.enumRowGuid == value) return;
                this.enumRowGuid = value;
                this.OnPropertyChanged("RowGuid");
            }
        }
        #endregion
        #region enumIsSynced
        public bool? IsSynced
         {
            get
            {
                return this.enumIsSynced;
            }
            set
            {
                if (this.enumIsSynced == value) return;
                this.enumIsSynced = value;
                this.OnPropertyChanged("IsSynced");
            }
        }
        #endregion
        #region StoreId
        /// <summary>
        /// Not mapped to a column, so this value is never saved and is empty on every reloaded
        /// record until set again.
        /// </summary>
        [NotMapped]
         public string StoreId   
         {
             get
             {
                 return this.enumStoreId;
             }
             set
             {
                 if (this.enumStoreId == value) return;
                 this.enumStoreId = value;
                 this.OnPropertyChanged("StoreId");
             }
         }
         #endregion
        #region FingerPositionText
        /// <summary>
        /// Not mapped, like StoreId: filled per instance for display and lost on reload.
        /// </summary>
        [NotMapped]
         public string FingerPositionText   
         {
             get
             {
                 return this.enumFingerPositionText;
             }
             set
             {
                 if (this.enumFingerPositionText == value) return;
                 this.enumFingerPositionText = value;
                 this.OnPropertyChanged("FingerPositionText");
             }
         }
         #endregion
	
         #region INotifyPropertyChanged Members
		
        public event PropertyChangedEventHandler PropertyChanged;
        protected virtual void OnPropertyChanged(string propertyName)
        {
            this.OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs(propertyName));
        }
        protected virtual void OnPropertyChanged(System.ComponentModel.PropertyChangedEventArgs eventArgs)
        {
            // Copying the delegate first means a handler removed between the null check and the
            // call cannot cause a null invocation.
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if (propertyChanged != null)
            {
                propertyChanged(this, eventArgs);
            }
        }
        #endregion
    } // End Class
}    
