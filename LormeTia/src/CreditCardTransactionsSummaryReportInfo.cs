/*
 * Holds a twelve-property subset of the credit card transaction fields for a summary report. It
 * leaves out the ticket total, TxAuthNo, TxReference, BarTabId and the Void flag that the detail
 * row classes carry.
 */
using System;

namespace LormeTia
{
    public class CreditCardTransactionsSummaryReportInfo
    {
        public string CCTransactionType { get; set; }
        public DateTime TimeDateStamp { get; set; }
        public string CardIssuer { get; set; }
        public string CardMember { get; set; }
        public double Gratuity { get; set; }
        public bool Swiped { get; set; }
        public int TicketId { get; set; }
        public double TxAmount { get; set; }
        public string TxResult { get; set; }
        public string TxSeqNo { get; set; }
        public int Card4 { get; set; }
        public int TransactionId { get; set; }
    }

}
