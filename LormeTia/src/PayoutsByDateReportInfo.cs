/*
 * Holds one payout record for a by-date report: id, transaction date, cashier, reason, vendor, the
 * amount as a double, and notes.
 */
using System;

namespace LormeTia
{
    public class PayoutsByDateReportInfo
    {
		public int PaidOutId { get; set; }
		public DateTime TxDate { get; set; }
		public string Cashier { get; set; }
		public string PaidOutReason { get; set; }
		public string PaidOutVendor { get; set; }
		public double PaidOutAmount { get; set; }
		public string Notes { get; set; }
    }
}
