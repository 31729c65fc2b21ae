/*
 * Carries one credit card transaction row for a per-server report: the same seventeen properties
 * as CreditCardTransactionsByOrderIDReportInfo, followed by the user's name and id.
 */
using System;

namespace LormeTia
{
    public class CreditCardTransactionsByServerReportInfo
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
        public bool Void { get; set; }

        /// <summary>
        /// These three fields are the only additions over the by-order shape. With no shared base
        /// type, a change to any common field must be repeated by hand in both classes.
        /// </summary>
        public String FirstName { get; set; }
        public String LastName { get; set; }
        public int UserId { get; set; }

    }

}
