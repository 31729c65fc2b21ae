/*
 * Holds one house account transaction: the customer name and account id, ticket and transaction
 * ids, a timestamp, and sale and deposit amounts kept as separate fields.
 */
using System;

namespace LormeTia
{
    public class HouseAccountTransactionsReportInfo
    {
        public string CustomerName { get; set; }
        public DateTime TimeDateStamp { get; set; }
        public double SaleAmount { get; set; }
        public double DepositAmount { get; set; }
        public int TicketId { get; set; }
        public int CustomerAccountId { get; set; }
        public int TransactionId { get; set; }
    }
}
