/*
 * Holds one house account summary row: customer and account ids, name, balance due, maximum value
 * and transaction count.
 */
namespace LormeTia
{
    public class HouseAccountSummaryReportInfo
    {
		public int CustomerAccountId { get; set; }
		public string CustomerName { get; set; }
		public int CustomerId { get; set; }
		public double BalanceDue { get; set; }
		public double MaximumValue { get; set; }
		public int CountOfTransactionId { get; set; }
    }
}
