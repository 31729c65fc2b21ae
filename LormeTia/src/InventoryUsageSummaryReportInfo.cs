/*
 * Holds one summarized inventory usage row: item, unit, supplier, and the summed quantity and cost
 * as doubles.
 */
namespace LormeTia
{
    public class InventoryUsageSummaryReportInfo
    {
          public string ItemName { get; set; }
          public string InventoryUnit { get; set; }
          public string Supplier { get; set; }
          public double SumQty { get; set; }
          public double SumCost { get; set; }
    }

}
