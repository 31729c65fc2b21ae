/*
 * Holds one row grouped by order type and transaction type: a ticket count, a guest sum and an
 * amount sum.
 */
namespace LormeTia
{
	public class TransactionsByOrderTypeReportInfo
	{
		public string OrderType { get; set; }
		public string TransactionType { get; set; }
		public int CountOfTicketId { get; set; }
		public int SumOfGuests { get; set; }
		public double SumOfAmount { get; set; }
	}
}
