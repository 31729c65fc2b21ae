/*
 * Data holder with the same four properties and types as RegularAndRetailItemSalesReportInfo.
 */
namespace LormeTia
{
    public class RetailSalesByCategoryReportInfo
    {
        public string MenuCategoryName { get; set; }
        public string ItemName { get; set; }
        public double SumOfQuantity { get; set; }
        public double SumOfPrice { get; set; }
    }
}
