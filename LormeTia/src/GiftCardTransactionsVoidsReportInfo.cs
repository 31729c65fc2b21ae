/*
 * Holds one gift card voids row. Its seven properties match GiftCardTransactionsReportInfo in
 * name, type and order, and no field marks the row as voided.
 */
using System;

namespace LormeTia
{
    public class GiftCardTransactionsVoidsReportInfo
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
