/*
 * Maps one row of the Inventory table, with InventoryId as the key. Most columns are nullable. The
 * three NotMapped members, AisleName, QtyRemaining and UnitCost, are filled in memory and never
 * stored, and the two numbers among them are plain doubles.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the Inventory table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("Inventory")]
    public class Inventory : INotifyPropertyChanged
    {
        [Key]
        public int InventoryId { get; set; }
        public int? AisleId { get; set; }
        /// <summary>
        /// Aisle text kept beside AisleId but not stored in the table.
        /// </summary>
        [NotMapped]
        public string AisleName { get; set; }
        public bool? CarryOutOnly { get; set; }
        public double? CaseCost { get; set; }
        public string CaseSKU { get; set; }
        public int? CountTime { get; set; }
        public double? CurrentQuantityActual { get; set; }
        public double? CurrentQuantityEstimate { get; set; }
        public bool? Disable { get; set; }
        public int? InventoryCategoryId { get; set; }
        public int? InventoryTypeId { get; set; }
        public int? InventoryUnitId { get; set; }
        public string ItemName { get; set; }
        public string ItemNotes { get; set; }
        public int? ItemsPerPack { get; set; }
        public double? MaximumQuantity { get; set; }
        public string PackSKU { get; set; }
        public int? PacksPerCase { get; set; }
        public double? QBCurrentDayUsage { get; set; }
        /// <summary>
        /// A plain double, so it reads 0 until the code that loads the row sets it, and 0 can't be
        /// told apart from a value that was never computed.
        /// </summary>
        [NotMapped]
        public double QtyRemaining { get; set; }
        public double? ReorderLevel { get; set; }
        public int? RetailAisleId { get; set; }
        public int? SecondarySupplierId { get; set; }
        public int? SupplierId { get; set; }
        public DateTime? TimeDateStamp { get; set; }
        /// <summary>
        /// Same rule as QtyRemaining: it defaults to 0, not null, and is lost when the row is saved
        /// and read back.
        /// </summary>
        [NotMapped]
        public double UnitCost { get; set; }
        public string UnitSKU { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
