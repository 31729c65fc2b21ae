/*
 * Data holder pairing an item name with a summed quantity and price, with no category field.
 */
namespace LormeTia
{
    public class BarModifierSalesReportInfo
    {
        public string ItemName { get; set; }
        public double SumOfQuantity { get; set; }
        public double SumOfPrice { get; set; }
    }
}
