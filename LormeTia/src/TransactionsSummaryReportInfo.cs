/*
 * Holds one per-transaction-type aggregate: the count, sum, average, minimum and maximum of
 * TxAmount, all assigned from outside.
 */
namespace LormeTia
{
    public class TransactionsSummaryReportInfo
    {
      public string TransactionType { get; set; }
      public int CountOfTxAmount { get; set; }
      public double SumOfTxAmount { get; set; }
      public double AvgOfTxAmount { get; set; }
      public double MinOfTxAmount { get; set; }
      public double MaxOfTxAmount { get; set; }

    }
}
