/*
 * Maps one row of the Refunds table for Entity Framework. The constructor gives each new instance
 * a fresh RowGuid and marks it unsynced. StoreId and MerchantId are carried in memory only.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the Refunds table.
    /// </summary>
    [Table("Refunds")]
    public class Refund : INotifyPropertyChanged
    {
        /// <summary>
        /// Runs for every new instance, including those Entity Framework builds when loading rows.
        /// On load, the stored values then replace the ones set here.
        /// </summary>
        public Refund()
        {
            // Each call to Guid.NewGuid yields a new value, so two refunds created in memory never
            // share a RowGuid.
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int RefundId { get; set; }
        public bool? Archived { get; set; }
        public int? CashDrawerId { get; set; }
        public bool? DrawerReset { get; set; }
        public int? DrawerResetId { get; set; }
        public bool? IsSynced { get; set; }
        public int? PaymentTypeId { get; set; }
        public double? RefundAmount { get; set; }
        public int? RefundReasonId { get; set; }
        public int? RefundType { get; set; }
        public int? TerminalId { get; set; }
        public int? TicketId { get; set; }
        public DateTime? TimeDateStamp { get; set; }
        public int? UserId { get; set; }
        public bool? Void { get; set; }
        /// <summary>
        /// RowGuid is not nullable, unlike most columns here, so it always holds a value; the
        /// constructor guarantees it is not Guid.Empty for new rows.
        /// </summary>
        public Guid RowGuid { get; set; }
        /// <summary>
        /// NotMapped keeps StoreId and MerchantId out of the table. They are neither saved nor
        /// filled when a row is loaded.
        /// </summary>
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
