/*
 * Carries one deposit transaction as plain settable properties: the destination account, totals,
 * cash-back details, currency and exchange rate, and its line items. Nothing here is computed or
 * validated. Each value is whatever the filling code assigns, and unset decimals read as 0.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class Deposit
    {
        public string Id { get; set; }
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        public string EditSequence { get; set; }
        public int TxnNumber { get; set; }
        public DateTime TxnDate { get; set; }
        public string DepositToAccountId { get; set; }
        public string DepositToAccountName { get; set; }
        public string Memo { get; set; }
        public decimal DepositTotal { get; set; }
        /// <summary>
        /// Not derived from DepositTotal and ExchangeRate in this class; each total is set on its
        /// own, so changing one leaves the other as it was.
        /// </summary>
        public decimal DepositTotalInHomeCurrency { get; set; }
        public string CashBackInfoId { get; set; }
        public string CashBackInfoAccountId { get; set; }
        public string CashBackInfoAccountName { get; set; }
        public string CashBackInfoMemo { get; set; }
        public decimal CashBackInfoAmount { get; set; }
        public string CurrencyId { get; set; }
        public string CurrencyName { get; set; }
        public decimal ExchangeRate { get; set; }
        public string ExternalGUID { get; set; }
        /// <summary>
        /// Line items are held as one string rather than a list of line objects, so this class does
        /// not fix how several lines are laid out in it.
        /// </summary>
        public string LineItems { get; set; }
    }
}
