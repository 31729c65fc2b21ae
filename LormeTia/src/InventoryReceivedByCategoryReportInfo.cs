/*
 * Holds one inventory receipt row for a by-category report. It has the ten properties of
 * InventoryReceivedBySupplierReportInfo plus InventoryCategory at the end, with cost and
 * quantities as doubles.
 */
using System;

namespace LormeTia
{
    public class InventoryReceivedByCategoryReportInfo
    {
        public string Supplier { get; set; }
        public string ItemName { get; set; }
        public double UnitCost { get; set; }
        public double QtyReceived { get; set; }
        public double QtyRemaining { get; set; }
        public int UserId { get; set; }
        public string InvoiceNumber { get; set; }
        public DateTime TimeDateStamp { get; set; }
        public string ReceivedBy { get; set; }
        public string InventoryUnitAbbreviation { get; set; }
        public string InventoryCategory { get; set; }
    }

}
