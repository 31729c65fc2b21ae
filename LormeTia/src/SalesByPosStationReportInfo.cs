/*
 * Holds the same summary fields as SalesByHourReportInfo, keyed by an integer TerminalId. Counts
 * are ints and the other sums are doubles.
 */
namespace LormeTia
{
    public class SalesByPosStationReportInfo
    {
        public int TerminalId { get; set; }
        public int CountOfTicketId { get; set; }
        public int SumOfGuests { get; set; }
        public double SumOfSubtotal { get; set; }
        public double TotalTax { get; set; }
        public double SumOfGratuityAmount { get; set; }
        public double SumOfDiscount { get; set; }
        public double MaxOrder { get; set; }
        public double MinOrder { get; set; }
    }
}
