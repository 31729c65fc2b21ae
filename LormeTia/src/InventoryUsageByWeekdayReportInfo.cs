/*
 * Holds one inventory usage row per weekday. It carries both a numeric DayNumber and a DayName
 * string, and nothing here keeps the two consistent.
 */
namespace LormeTia
{
    public class InventoryUsageByWeekdayReportInfo
    {
        public int DayNumber { get; set; }
        public string DayName { get; set; }
        public string InventoryCategory { get; set; }
        public string ItemName { get; set; }
        public string InventoryUnit { get; set; }
        public double SumQty { get; set; }
        public double SumCost { get; set; }
    }

}
