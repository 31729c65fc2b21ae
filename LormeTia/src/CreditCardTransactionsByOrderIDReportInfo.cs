/*
 * Carries one credit card transaction row for a report by order, as seventeen independent
 * auto-properties with no logic or validation. CreditCardVoidsByOrderIDReportInfo declares the
 * same seventeen and CreditCardTransactionsByServerReportInfo extends them, but they share no base
 * type.
 */
using System;

namespace LormeTia
{
    public class CreditCardTransactionsByOrderIDReportInfo
    {
        public int TicketId { get; set; }
        public double TicketTotal { get; set; }
        public string CCTransactionType { get; set; }
        public int TransactionId { get; set; }
        public DateTime TimeDateStamp { get; set; }
        public string TxResult { get; set; }
        public string TxAuthNo { get; set; }
        public string TxReference { get; set; }
        public string TxSeqNo { get; set; }
        public bool Swiped { get; set; }
        public string CardIssuer { get; set; }
        public string CardMember { get; set; }
        public double TxAmount { get; set; }
        public double Gratuity { get; set; }
        public int Card4 { get; set; }
        public int BarTabId { get; set; }
        /// <summary>
        /// Void is a plain settable flag that defaults to false; nothing here filters voided rows
        /// out.
        /// </summary>
        public bool Void { get; set; }
    }

}
