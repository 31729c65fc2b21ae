/*
 * Holds one inventory item for a summary report: category, supplier, CaseSKU and case cost,
 * reorder and maximum levels, pack sizes, estimated and actual quantities, aisle and unit
 * abbreviation.
 */
using System;

namespace LormeTia
{
    public class InventoryItemsSummaryReportInfo
    {
        public string InventoryCategory { get; set; }
        public int InventoryId { get; set; }
        public string ItemName { get; set; }
        public DateTime TimeDateStamp { get; set; }
        public string Supplier { get; set; }
        public string CaseSKU { get; set; }
        public double CaseCost { get; set; }
        public double ReorderLevel { get; set; }
        public double MaximumQuantity { get; set; }
        /// <summary>
        /// ItemsPerPack and PacksPerCase are ints while the quantity fields are doubles. Any
        /// items-per-case figure, such as 12 times 4 giving 48, is left to the caller.
        /// </summary>
        public int ItemsPerPack { get; set; }
        public int PacksPerCase { get; set; }
        public double CurrentQuantityEstimate { get; set; }
        public double CurrentQuantityActual { get; set; }
        public string AisleName { get; set; }
        public string InventoryUnitAbbreviation { get; set; }
    }
}
