/*
 * Holds one gift card transaction: id, time, card stripe, ticket, cashier, and separate add-value
 * and sale amounts as doubles.
 */
using System;

namespace LormeTia
{
    public class GiftCardTransactionsReportInfo
    {
        public int TransactionId { get; set; }
        public DateTime TimeDateStamp { get; set; }
        public string GiftCardStripe { get; set; }
        public int TicketId { get; set; }
        public string Cashier { get; set; }
        public double AddValueAmount { get; set; }
        public double SaleAmount { get; set; }
    }
}
