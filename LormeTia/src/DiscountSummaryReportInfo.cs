/*
 * Holds one grouped discount row: the name, the summed amount, the ticket count and the summed
 * item count, none of which the class computes.
 */
namespace LormeTia
{
    public class DiscountSummaryReportInfo
    {
        public string DiscountName { get; set; }
        public double SumOfTotalAmount { get; set; }
        public int CountOfTicketId { get; set; }
        public int SumOfTotalItems { get; set; }
    }
}
