/*
 * Holds one ticket-level one-time discount: ticket id, time, user name and total amount.
 */
using System;

namespace LormeTia
{
    public class OneTimeDiscountsReportInfo
    {
        public int TicketId { get; set; }
        public DateTime TimeDateStamp { get; set; }
        public string UserName { get; set; }
        public double TotalAmount { get; set; }
    }
}
