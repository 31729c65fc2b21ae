/*
 * Holds one inventory usage row by supplier. It has the same five properties as
 * InventoryUsageSummaryReportInfo, in the same order.
 */
namespace LormeTia
{
    public class InventoryUsageBySupplierReportInfo
    {
        public string ItemName { get; set; }
        public string InventoryUnit { get; set; }
        public string Supplier { get; set; }
        public double SumQty { get; set; }
        public double SumCost { get; set; }
    }

}
