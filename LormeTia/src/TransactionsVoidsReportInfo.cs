/*
 * Holds one voided transaction row: the nine properties of TransactionsLargeAmountReportInfo, with
 * Amount as a double, plus an ExtendedInfo string.
 */
using System;

namespace LormeTia
{
    public class TransactionsVoidsReportInfo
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
      public string ExtendedInfo { get; set; }
    }
}
