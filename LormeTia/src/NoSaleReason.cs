/*
 * Holds one no-sale reason as a database-mapped record: an id, the reason text, a row Guid and a
 * nullable sync flag. The constructor gives each new instance a fresh Guid and marks it unsynced.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using PropertyChanged;
namespace LormeTia
{
    public class NoSaleReason : INotifyPropertyChanged
    {

        public int NoSaleReasonId { get; set; }

        /// <summary>
        /// The property maps back to the NoSaleReason column, because C# forbids a member named
        /// like its class.
        /// </summary>
        [Column("NoSaleReason")]
        [StringLength(100)]
        public string NoSaleReason1 { get; set; }

        public Guid RowGuid { get; set; }

        public bool? IsSynced { get; set; }

        /// <summary>
        /// Not mapped, so these values are never persisted.
        /// </summary>
        [NotMapped]
        public string StoreId { get; set; }

        [NotMapped]
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;

        public NoSaleReason()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }
    }
}
