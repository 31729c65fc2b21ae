/*
 * Holds one house account row for a balance-due summary. It is identical, property for property,
 * to HouseAccountSummaryReportInfo.
 */
namespace LormeTia
{
    public class HouseAccountSummaryBalanceDueReportInfo
    {
		public int CustomerAccountId { get; set; }
		public string CustomerName { get; set; }
		public int CustomerId { get; set; }
		public double BalanceDue { get; set; }
		public double MaximumValue { get; set; }
		public int CountOfTransactionId { get; set; }
    }
}
