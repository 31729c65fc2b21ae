/*
 * Holds one large-amount transaction row with the same nine property names as
 * TransactionsDetailReportInfo, but with Amount as a double. No threshold is defined here.
 */
using System;

namespace LormeTia
{
    public class TransactionsLargeAmountReportInfo
    {
      public string TransactionType { get; set; }
      public int TransactionId { get; set; }
      public int TicketId { get; set; }
      public int TerminalId { get; set; }
      public int CashDrawerId { get; set; }
      public DateTime TimeDateStamp { get; set; }
      public string LastName { get; set; }
      public string FirstName { get; set; }
      public double Amount { get; set; }
    }
}
