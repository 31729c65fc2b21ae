/*
 * Data holder with a category name, an item name, and a summed quantity and price as doubles.
 */
namespace LormeTia
{
    public class RegularAndRetailItemSalesReportInfo
    {
        public string MenuCategoryName { get; set; }
        public string ItemName { get; set; }
        public double SumOfQuantity { get; set; }
        public double SumOfPrice { get; set; }
    }
}
