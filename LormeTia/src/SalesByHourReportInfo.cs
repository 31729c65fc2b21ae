/*
 * Data holder for a sales summary keyed by an integer SalesByHour. It holds the ticket count and
 * guest sum as ints, and subtotal, tax, gratuity, discount, MaxOrder and MinOrder as doubles.
 */
namespace LormeTia
{
    public class SalesByHourReportInfo
    {
        public int SalesByHour { get; set; }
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
