/*
 * Maps one row of the PaidOutReasons table. The constructor seeds RowGuid and IsSynced for new
 * rows, and StoreId and MerchantId stay in memory only.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the PaidOutReasons table.
    /// </summary>
    [Table("PaidOutReasons")]
    public class PaidOutReason : INotifyPropertyChanged
    {
        public PaidOutReason()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int PaidOutReasonId { get; set; }
        public int? ButtonPosition { get; set; }
        public bool? IsSynced { get; set; }
        /// <summary>
        /// C# forbids a member with the same name as its enclosing class, so the PaidOutReason
        /// column is bound to PaidOutReason1 through the Column attribute.
        /// </summary>
        [Column("PaidOutReason")]
        public string PaidOutReason1 { get; set; }
        public Guid RowGuid { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
