/*
 * Holds one discount applied to a ticket: the time, the user name, the discount name and the total
 * amount.
 */
using System;

namespace LormeTia
{
    public class DiscountDetailsReportInfo
    {
        public int TicketId { get; set; }
        public DateTime TimeDateStamp { get; set; }
        public string UserName { get; set; }
        public string DiscountName { get; set; }
        public double TotalAmount { get; set; }
    }
}
