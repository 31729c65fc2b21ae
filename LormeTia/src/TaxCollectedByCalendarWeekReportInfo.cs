/*
 * Holds the same seven totals as the business-day type, grouped by an int TaxYear and an int
 * TaxWeek instead of a day string.
 */
namespace LormeTia
{
    public class TaxCollectedByCalendarWeekReportInfo
    {
		public double SumTax1 { get; set; }
		public double SumTax2 { get; set; }
		public double SumTax3 { get; set; }
		public double SumSubtotal { get; set; }
		public double GratuitiesTotal { get; set; }
		public double SurchargeTotal { get; set; }
		public double DiscountTotal { get; set; }
		public int TaxYear { get; set; }
		public int TaxWeek { get; set; }
    }
}
