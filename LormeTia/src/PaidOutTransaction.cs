/*
 * Maps one row of the PaidOutTransactions table, keyed by PaidOutId: a PaidOutAmount with its
 * reason, vendor, drawer, terminal, user and time, plus nullable Void, Archived and drawer-reset
 * flags.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the PaidOutTransactions table.
    /// </summary>
    [Table("PaidOutTransactions")]
    public class PaidOutTransaction : INotifyPropertyChanged
    {
        /// <summary>
        /// New instances get a fresh RowGuid and IsSynced set to false. StoreId and MerchantId are
        /// NotMapped and are not stored.
        /// </summary>
        public PaidOutTransaction()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int PaidOutId { get; set; }
        public bool? Archived { get; set; }
        public int? CashDrawerId { get; set; }
        public bool? DrawerReset { get; set; }
        public int? DrawerResetId { get; set; }
        public bool? IsSynced { get; set; }
        public string Notes { get; set; }
        /// <summary>
        /// Stored as a double, so an amount such as 0.10 is held inexactly and sums may need
        /// rounding.
        /// </summary>
        public double? PaidOutAmount { get; set; }
        public int? PaidOutReasonId { get; set; }
        public int? PaidOutVendorId { get; set; }
        public int? TerminalId { get; set; }
        public DateTime? TimeDateStamp { get; set; }
        public int? UserId { get; set; }
        public bool? Void { get; set; }
        public Guid RowGuid { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
