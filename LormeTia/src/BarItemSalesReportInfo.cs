/*
 * Data holder pairing a category name and item name with a summed quantity and a summed price,
 * both doubles.
 */
namespace LormeTia
{
    public class BarItemSalesReportInfo
    {
        public string MenuCategoryName { get; set; }
        public string ItemName { get; set; }
        public double SumOfQuantity { get; set; }
        public double SumOfPrice { get; set; }
    }
}
