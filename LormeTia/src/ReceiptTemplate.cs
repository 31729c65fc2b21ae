/*
 * Holds a named receipt template plus its order-item, payment and discount-detail text, a default
 * flag, a row GUID and a sync flag. Each setter compares the new value with the current one and
 * returns early on a match. Otherwise it stores the value and raises PropertyChanged through
 * OnPropertyChanged, so bindings hear only real changes.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Runtime.CompilerServices;


namespace LormeTia
{
    public class ReceiptTemplate : INotifyPropertyChanged
    {
        /// <summary>
        /// The fields start null, so each string assignment here differs and passes its setter's
        /// check. The events have no subscribers yet, and the null check in OnPropertyChanged skips
        /// them. Every text property starts empty rather than null.
        /// </summary>
        public ReceiptTemplate() {
            this.RowGuid = Guid.NewGuid();
            this.IsSynced = false;
            this.Name = string.Empty;
            this.Template = "";
            this.OrderItems = "";
            this.Payments = "";
            this.DiscountDetails = "";
        }
        [Key]
        public int Id { get => _id; set { if (_id == value) return; _id = value; OnPropertyChanged(); } }
        /// <summary>
        /// Ordinal comparison is case-sensitive: "Receipt" to "receipt" counts as a change, and
        /// null to null does not.
        /// </summary>
        public string Name { get => _Name; set { if (string.Equals(_Name, value, StringComparison.Ordinal)) return; _Name = value; OnPropertyChanged(); } }
        public string Template { get => _Template; set { if (string.Equals(_Template, value, StringComparison.Ordinal)) return; _Template = value; OnPropertyChanged(); } }
        public string OrderItems { get => _OrderItems; set { if (string.Equals(_OrderItems, value, StringComparison.Ordinal)) return; _OrderItems = value; OnPropertyChanged(); } }
        public string Payments { get => _Payments; set { if (string.Equals(_Payments, value, StringComparison.Ordinal)) return; _Payments = value; OnPropertyChanged(); } }
        public string DiscountDetails { get => _DiscountDetails; set { if (string.Equals(_DiscountDetails, value, StringComparison.Ordinal)) return; _DiscountDetails = value; OnPropertyChanged(); } }
        public bool IsDefault { get => _IsDefault; set { if (_IsDefault == value) return; _IsDefault = value; OnPropertyChanged(); } }
        public Guid RowGuid { get => _RowGuid; set { if (_RowGuid == value) return; _RowGuid = value; OnPropertyChanged(); } }

        /// <summary>
        /// Nullable Equals treats null and null as equal, so null to false raises the event but a
        /// repeated null does not.
        /// </summary>
        public bool? IsSynced { get => _IsSynced; set { if (_IsSynced.Equals(value)) return; _IsSynced = value; OnPropertyChanged(); } }
        /// <summary>
        /// NotMapped keeps StoreId out of the table while it still raises change events.
        /// </summary>
        [NotMapped]
        public string StoreId { get => _StoreId; set { if (string.Equals(_StoreId, value, StringComparison.Ordinal)) return; _StoreId = value; OnPropertyChanged(); } }
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// CallerMemberName supplies the setter's property name, for example "Template".
        /// </summary>
        protected void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
        #region Variables
        /// <summary>
        /// These are the backing fields read and written by the accessors above.
        /// </summary>
        private int _id;
        private string _Name;
        private string _Template;
        private string _OrderItems;
        private string _Payments;
        private string _DiscountDetails;
        private bool _IsDefault;
        private Guid _RowGuid;
        private bool? _IsSynced;
        private string _StoreId;
        #endregion

    }
}
