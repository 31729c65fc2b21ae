/*
 * Holds one inventory receipt row for a by-supplier report: supplier, item, unit cost, received
 * and remaining quantities, receiving user id and name, invoice number, time and unit
 * abbreviation.
 */
using System;

namespace LormeTia
{
    public class InventoryReceivedBySupplierReportInfo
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
    }

}
