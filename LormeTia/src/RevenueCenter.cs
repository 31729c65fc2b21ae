/*
 * Describes a revenue center record; construction gives it a new RowGuid and sets IsSynced to
 * false, and a protected helper raises PropertyChanged.
 */
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System;

namespace LormeTia
{
    public class RevenueCenter : INotifyPropertyChanged
    {
        public RevenueCenter()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        public int            RevenueCenterId { get; set; }

        /// <summary>
        /// C# forbids a member named RevenueCenter inside its own class, so Column maps this
        /// property to that column name, with StringLength capping it at 50 characters.
        /// </summary>
        [Column("RevenueCenter")]
        [StringLength(50)]
        public string         RevenueCenter1 { get; set; }
        public Guid           RowGuid { get; set; }
        public bool?          IsSynced { get; set; }

        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            var handler = PropertyChanged;
            if (handler != null)
                handler(this, eventArgs);
        }
    }
}
