/*
 * Maps one row of the RoomCharges table, holding the room number, folio, amounts, PMS request and
 * response text, and status flags. The constructor assigns a new RowGuid and sets IsSynced to
 * false. The many NotMapped order figures live only in memory and are set by whatever code loads
 * or builds the charge.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the RoomCharges table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("RoomCharges")]
    public class RoomCharge : INotifyPropertyChanged
    {
        /// <summary>
        /// This also runs when rows are loaded; the stored RowGuid and IsSynced then overwrite
        /// these values.
        /// </summary>
        public RoomCharge()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int RoomChargeId { get; set; }
        public int? TicketId { get; set; }
        /// <summary>
        /// RoomNum is limited to 10 characters and Folio to 50 by StringLength.
        /// </summary>
        [StringLength(10)]
        public string RoomNum { get; set; }
        [StringLength(50)]
        public string Folio { get; set; }
        public int? FolioNumber { get; set; }
        public double? TxAmount { get; set; }
        public double? GratuityAmount { get; set; }
        public DateTime? TimeDateStamp { get; set; }
        public string PMSSent { get; set; }
        public string PMSResponse { get; set; }
        public int? TerminalId { get; set; }
        public int? UserId { get; set; }
        public bool? Archived { get; set; }
        public bool? Void { get; set; }
        /// <summary>
        /// Unlike the nullable mapped amounts, the NotMapped totals are plain doubles. They start
        /// at 0, not null, until code assigns them.
        /// </summary>
        [NotMapped]
        public double DeliveryCharge { get; set; }
        [NotMapped]
        public double Discount { get; set; }
        /// <summary>
        /// IsSynced sits among NotMapped members but has no attribute, so it is a real column.
        /// </summary>
        public bool? IsSynced { get; set; }
        [NotMapped]
        public double OrderGratuityAmount { get; set; }
        [NotMapped]
        public double OrderTotal { get; set; }
        [NotMapped]
        public int OrderTypeId { get; set; }
        /// <summary>
        /// RowGuid is mapped and not nullable, so every saved row carries one.
        /// </summary>
        public Guid RowGuid { get; set; }
        [NotMapped]
        public double Subtotal { get; set; }
        [NotMapped]
        public double SurchargeAmount { get; set; }
        [NotMapped]
        public double Tax1 { get; set; }
        [NotMapped]
        public double Tax2 { get; set; }
        [NotMapped]
        public double Tax3 { get; set; }
        [NotMapped]
        public double TaxTotal { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
