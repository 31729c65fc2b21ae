/*
 * Holds one inventory item's on-hand snapshot: its category, aisle, colors, the latest physical
 * count split into unit, pack and case amounts with their names, conversion sizes, remaining
 * quantity and value, reorder level and the last count time. It contains no logic. Any agreement
 * between PhysicalCount and its unit, pack and case parts, or between CountTime and CountTimeText,
 * holds only if the code setting them keeps it.
 */
using System;
using System.Runtime.CompilerServices;
using PropertyChanged;
using System.ComponentModel.DataAnnotations;

namespace LormeTia
{
    /// <summary>
    /// Fody PropertyChanged weaves INotifyPropertyChanged into the class, so each property setter
    /// here raises PropertyChanged when the value changes.
    /// </summary>
    [AddINotifyPropertyChangedInterface]
    public class InventoryQuantityOnHand
    {
        public string BackgroundColor { get; set; }
        public string ForegroundColor { get; set; }
        public int InventoryCategoryId { get; set; }
        public string CategoryName { get; set; }
        public int AisleId { get; set; }
        public string AisleName { get; set; }
        public int InventoryId { get; set; }
        public string ItemName { get; set; }
        public double MaximumQuantity { get; set; }
        public double PhysicalCount { get; set; }
        public double PhysicalCountUnit { get; set; }
        public double PhysicalCountPack { get; set; }
        public double PhysicalCountCase { get; set; }
        public string PhysicalCountUnitName { get; set; }
        public string PhysicalCountPackName { get; set; }
        public string PhysicalCountCaseName { get; set; }
        /// <summary>
        /// ItemsPerPack and PacksPerCase start at 0 until assigned, and nothing in this class keeps
        /// them positive.
        /// </summary>
        public int ItemsPerPack { get; set; }
        public int PacksPerCase { get; set; }
        public double QuantityRemaining { get; set; }
        public double QuantityRemainingValue { get; set; }
        public double ReorderLevel { get; set; }
        /// <summary>
        /// Until assigned, LastCount stays at DateTime.MinValue.
        /// </summary>
        public DateTime LastCount { get; set; }
        public int CountTime { get; set; }
        public string CountTimeText { get; set; }
        public int InventoryAdjustReasonId { get; set; }
        public bool ResetToZero { get; set; }
    }
}
