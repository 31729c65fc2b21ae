/*
 * Data holder with twelve string properties. Every value, including the ticket id, times and
 * totals, is kept as text, so any formatting or parsing is left to the code that fills or reads
 * it.
 */
namespace LormeTia
{
    public class DeliveriesReportInfo
    {
        public string TicketId { get; set; }
        public string OrderStarted { get; set; }
        public string TimeOut { get; set; }
        public string TimeIn { get; set; }
        public string Driver { get; set; }
        public string Cashier { get; set; }
        public string PaymentMethod { get; set; }
        public string Customer { get; set; }
        public string Phone { get; set; }
        public string Address { get; set; }
        public string Total { get; set; }
        public string TotalTime { get; set; }
    }
}
