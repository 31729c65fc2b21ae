/*
 * Holds tax totals for one business day: three tax sums, subtotal, gratuity, surcharge and
 * discount totals, an int TaxYear and a string TaxDay.
 */
namespace LormeTia
{
    public class TaxCollectedByBusinessDayReportInfo
    {
        public double SumTax1 { get; set; }
        public double SumTax2 { get; set; }
        public double SumTax3 { get; set; }
        public double SumSubtotal { get; set; }
        public double GratuitiesTotal { get; set; }
        public double SurchargeTotal { get; set; }
        public double DiscountTotal { get; set; }
        public int TaxYear { get; set; }
        public string TaxDay { get; set; }
    }
}
