/*
 * Data holder for one item row: category and item name, price, tax rate and deposit as doubles,
 * two bool flags, an integer PLU and a string SKU.
 */
namespace LormeTia
{
    public class RetailItemsSummaryReportInfo
    {
        public string MenuCategoryName { get; set; }
        public string ItemName { get; set; }
        public double Price { get; set; }
        public double TaxRate { get; set; }
        public double Deposit { get; set; }
        public bool PriceByWeight { get; set; }
        public bool VerifyAge { get; set; }
        public int PLU { get; set; }
        public string SKU { get; set; }
    }
}
