/*
 * Describes one gift card server log row, mapped to the GiftCardServerLog table. Each row holds
 * the operator, transaction and account codes, reference and invoice numbers, amount, balance, and
 * void and archive flags. Properties marked NotMapped stay off the table; they carry store and
 * merchant identity, cashier name, display text, colors and button visibility for showing the row.
 * The PropertyChanged weaving attribute adds change notification to the properties without
 * hand-written setters.
 */
using System;
using PropertyChanged;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    [Table("GiftCardServerLog")]
    [AddINotifyPropertyChangedInterface]
    public class GiftCardServerLog
    {
        /// <summary>
        /// Each new instance gets a fresh RowGuid and starts unsynced; values assigned after
        /// construction replace these defaults.
        /// </summary>
        public GiftCardServerLog()
        {
            RowGuid = System.Guid.NewGuid();
            IsSynced = false;
        }
        /// <summary>
        /// There is no Key attribute here, so Entity Framework's naming convention treats this
        /// property, the class name plus Id, as the primary key.
        /// </summary>
        public int GiftCardServerLogId { get; set; }
        /// <summary>
        /// The column is smalldatetime, which rounds to the nearest minute, so seconds are not kept
        /// once stored.
        /// </summary>
        [Column(TypeName = "smalldatetime")]
        public DateTime? TimeDateStamp { get; set; }
        public int? OperatorID { get; set; }
        [StringLength(50)]
        public string TranCode { get; set; }
        [StringLength(50)]
        public string AcctNo { get; set; }
        [StringLength(50)]
        public string RefNo { get; set; }
        public int? InvNo { get; set; }
        [StringLength(50)]
        public string SequenceNo { get; set; }
        [StringLength(50)]
        public string AuthCode { get; set; }
        public double? Amount { get; set; }
        public double? Balance { get; set; }
        public bool? Void { get; set; }
        public bool? Archived { get; set; }
        public System.Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MerchantId { get; set; }
        [NotMapped]
        public string CashierName { get; set; }
        [NotMapped]
        public string GiftCardServerLogIdKeyboard { get; set; }
        [NotMapped]
        public string GiftCardServerLogIdSwipe { get; set; }
        [NotMapped]
        public string IconData { get; set; }
        [NotMapped]
        public string InvoiceNumberText { get; set; }
        [NotMapped]
        public string TextColor { get; set; }
        [NotMapped]
        public string TimeDateStampText { get; set; }
        [NotMapped]
        public string TranCodeText { get; set; }
        [NotMapped]
        public bool VoidButtonsVisible { get; set; }
        [NotMapped]
        public string VoidTransactionType { get; set; }
    }
}
