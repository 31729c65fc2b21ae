/*
 * Holds one transaction detail row. Unlike the large-amount and voids row types, its Amount is
 * decimal, so moving values between them needs an explicit conversion.
 */
using System;

namespace LormeTia
{
    public class TransactionsDetailReportInfo
    {
		public String TransactionType { get; set; }
		public int TransactionId { get; set; }
		public int TicketId { get; set; }
		public int TerminalId { get; set; }
		public int CashDrawerId { get; set; }
		public DateTime TimeDateStamp { get; set; }
		public String LastName { get; set; }
		public String FirstName { get; set; }
		public decimal Amount { get; set; }

    }
}
