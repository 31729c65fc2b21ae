/*
 * Holds one inventory usage row grouped by category and item, with the unit name and the summed
 * quantity and cost.
 */
namespace LormeTia
{
    public class InventoryUsageByCategoryReportInfo
    {
        public string InventoryCategory { get; set; }
        public string ItemName { get; set; }
        public string InventoryUnit { get; set; }
        public double SumQty { get; set; }
        public double SumCost { get; set; }
    }

}
