/*
 * Holds one payment-to-deposit row: transaction line and type, customer, date, reference, amount
 * and currency data. AmountInHomeCurrency is stored as given, not computed from Amount and
 * ExchangeRate.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class ReceivePaymentToDeposit
    {
        public string Id { get; set; }
        public string TxnLineID { get; set; }
        public string TxnType { get; set; }
        public string CustomerId { get; set; }
        public string CustomerName { get; set; }
        public DateTime TxnDate { get; set; }
        public string RefNumber { get; set; }
        public decimal Amount { get; set; }
        public string CurrencyId { get; set; }
        public string CurrencyName { get; set; }
        public decimal ExchangeRate { get; set; }
        public decimal AmountInHomeCurrency { get; set; }
    }
}
