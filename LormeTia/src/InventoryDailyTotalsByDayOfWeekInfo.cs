/*
 * Plain data row pairing an inventory item id and name with a day of week and its total.
 */
namespace LormeTia
{
    public class InventoryDailyTotalsByDayOfWeekInfo
    {
        public int InventoryItemId { get; set; }
        public string ItemName { get; set; }
        public int DayOfWeek { get; set; }
        public string DayOfWeekName { get; set; }
        public double Total { get; set; }
    }
}
