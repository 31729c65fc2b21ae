/*
 * Holds the eight summary fields shared by the hour, order-type and station holders, with no key
 * field of its own.
 */
namespace LormeTia
{
    public class SalesSubreport
    {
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
