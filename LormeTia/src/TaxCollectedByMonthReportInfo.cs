/*
 * Holds the same seven tax and total sums, grouped by an int TaxYear and an int TaxMonth. No range
 * check limits either value.
 */
namespace LormeTia
{
    public class TaxCollectedByMonthReportInfo
    {
		public double SumTax1 { get; set; }
		public double SumTax2 { get; set; }
		public double SumTax3 { get; set; }
		public double SumSubtotal { get; set; }
		public double GratuitiesTotal { get; set; }
		public double SurchargeTotal { get; set; }
		public double DiscountTotal { get; set; }
		public int TaxYear { get; set; }
		public int TaxMonth { get; set; }
    }

}
