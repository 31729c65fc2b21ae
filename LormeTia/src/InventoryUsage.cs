/*
 * Maps one row of the InventoryUsage table, keyed by InventoryUsageId. Each row links an inventory
 * item id and a ticket detail id to a nullable quantity used and a nullable cost.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the InventoryUsage table.
    /// </summary>
    [Table("InventoryUsage")]
    public class InventoryUsage : INotifyPropertyChanged
    {
        [Key]
        public int InventoryUsageId { get; set; }
        public int? InventoryItemId { get; set; }
        public int? TicketDetailsId { get; set; }
        public double? QtyUsed { get; set; }
        public double? Cost { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
