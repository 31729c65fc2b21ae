/*
 * Data holder for an item-level sales row that carries a caption string and an integer item count
 * beside summed quantity, price and SumPriceTax.
 */
namespace LormeTia
{
    public class SalesByItemTypeReportInfo
    {
        public string ReportCaption { get; set; }
        public int CountOfItemName { get; set; }
        public string ItemName { get; set; }
        public double SumOfQuantity { get; set; }
        public double SumOfPrice { get; set; }
        public double SumPriceTax { get; set; }
    }
}
