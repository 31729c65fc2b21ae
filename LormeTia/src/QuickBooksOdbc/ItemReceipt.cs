/*
 * Holds one item-receipt transaction header as plain properties with no logic. Totals, currency
 * and exchange rate are stored as given, so TotalAmountInHomeCurrency is not computed from
 * TotalAmount and ExchangeRate here. LinkedTxn, ExpenseLines and LineItems are each a single
 * string, not a collection.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class ItemReceipt
    {
        public string Id { get; set; }
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        public string EditSequence { get; set; }
        /// <summary>
        /// TxnNumber is an int, so an unset value reads as 0.
        /// </summary>
        public int TxnNumber { get; set; }
        public string VendorId { get; set; }
        public string VendorName { get; set; }
        public string APAccountId { get; set; }
        public string APAccountName { get; set; }
        public string LiabilityAccountId { get; set; }
        public string LiabilityAccountName { get; set; }
        public DateTime TxnDate { get; set; }
        public decimal TotalAmount { get; set; }
        public string CurrencyId { get; set; }
        public string CurrencyName { get; set; }
        public string RefNumber { get; set; }
        public decimal TotalAmountInHomeCurrency { get; set; }
        public string Memo { get; set; }
        public bool IsTaxIncluded { get; set; }
        public string SalesTaxCodeId { get; set; }
        public string SalesTaxCodeName { get; set; }
        /// <summary>
        /// ExchangeRate defaults to 0 on a new instance, so multiplying by it before it is set
        /// gives 0.
        /// </summary>
        public decimal ExchangeRate { get; set; }
        public string ExternalGUID { get; set; }
        public string LinkedTxn { get; set; }
        public string ExpenseLines { get; set; }
        public string LineItems { get; set; }
    }
}
