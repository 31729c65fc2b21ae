/*
 * Holds one non-cash gratuity row: the ticket total, the transaction type and amount, ids, the
 * order type, a timestamp, and the user's id and three name parts.
 */
using System;

namespace LormeTia
{
    public class NonCashGratuitiesReportInfo
    {
        public double TicketTotal { get; set; }
        public string TransactionType { get; set; }
        public double Amount { get; set; }
        public string LastName { get; set; }
        public string FirstName { get; set; }
        public string MiddleName { get; set; }
        public int TransactionId { get; set; }
        public int TicketId { get; set; }
        public string OrderType { get; set; }
        public DateTime TimeDateStamp { get; set; }
        public int UserId { get; set; }
    }
}
