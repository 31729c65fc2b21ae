/*
 * Holds one row of account invoice data: sale and deposit amounts as doubles, a timestamp and a
 * ticket id.
 */
using System;

namespace LormeTia
{
    public class AccountInvoiceReportInfo
    {
		public Double SaleAmount { get; set; }
		public Double DepositAmount { get; set; }
		public DateTime TimeDateStamp { get; set; }
		public int TicketId { get; set; }
    }
}
