/*
 * Same quantity and price sums as the other item rows, with OptionalGroupDescription text in place
 * of a category name.
 */
namespace LormeTia
{
    public class RegularModifierSalesReportInfo
    {
        public string OptionalGroupDescription { get; set; }
        public string ItemName { get; set; }
        public double SumOfQuantity { get; set; }
        public double SumOfPrice { get; set; }
    }
}
