/*
 * Maps one row of the InventoryReceived table, with InventoryReceivedId as the key. The
 * constructor seeds RowGuid and IsSynced. ItemName, Supplier, UserName, StoreId and MerchantId are
 * NotMapped text kept next to the id columns and never stored.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the InventoryReceived table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("InventoryReceived")]
    public class InventoryReceived : INotifyPropertyChanged
    {
        /// <summary>
        /// Each new instance gets a fresh RowGuid and IsSynced set to false. A value set
        /// afterwards, such as one loaded from the table, replaces them.
        /// </summary>
        public InventoryReceived()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int InventoryReceivedId { get; set; }
        public int? InventoryItemId { get; set; }
        public double? QtyReceived { get; set; }
        public double? QtyRemaining { get; set; }
        public double? UnitCost { get; set; }
        public int? UserId { get; set; }
        public int? SupplierId { get; set; }
        public DateTime? TimeDateStamp { get; set; }
        public string InvoiceNumber { get; set; }
        public bool? IsSynced { get; set; }
        [NotMapped]
        public string ItemName { get; set; }
        public string Notes { get; set; }
        [NotMapped]
        public string Supplier { get; set; }
        /// <summary>
        /// TotalCost is stored as its own column, and nothing in this class derives it from
        /// QtyReceived and UnitCost.
        /// </summary>
        public double? TotalCost { get; set; }
        [NotMapped]
        public string UserName { get; set; }
        public Guid RowGuid { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
