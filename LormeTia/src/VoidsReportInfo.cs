/*
 * Holds one voided ticket: the reason, ticket and terminal ids, time, the user's full name and id,
 * order type, subtotal and tax.
 */
using System;

namespace LormeTia
{
    public class VoidsReportInfo
    {
      public string VoidReason { get; set; }
      public int TicketId { get; set; }
      public DateTime TimeDateStamp { get; set; }
      public string FullName { get; set; }
      public int UserId { get; set; }
      public string OrderType { get; set; }
      public int TerminalId { get; set; }
      public double Subtotal { get; set; }
      public double Tax { get; set; }
    }

}
