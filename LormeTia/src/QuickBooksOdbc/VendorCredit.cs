using System;

namespace LormeTia.QuickBooksOdbc
{
    /// <summary>
    /// A credit from a vendor against an accounts payable account, with its amounts, optional
    /// currency details, and expense and item lines.
    /// </summary>
    public class VendorCredit
    {
        public string Id { get; set; }
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        /// <summary>
        /// EditSequence goes with Id when the credit is modified later.
        /// </summary>
        public string EditSequence { get; set; }
        public int TxnNumber { get; set; }

        /// <summary> Vendor ID associated with the credit.</summary>
        public string VendorId { get; set; }
        /// <summary> Name of the vendor associated with the credit.</summary>
        public string VendorName { get; set; }

        /// <summary> Account credited</summary>
        public string APAccountId { get; set; }
        /// <summary> Name of the account credited</summary>
        public string APAccountName { get; set; }

        /// <summary> Date the credit should be/was applied</summary>
        public DateTime TxnDate { get; set; }

        /// <summary> Credit amount, in transaction currency. </summary>
        public decimal CreditAmount { get; set; }

        /// <summary> Unused balance of credit amount, in transaction currency. </summary>
        public decimal OpenAmount { get; set; }

        /// <summary> The customer account's currency, is populated only if customer:job is in a different currency (for MultiCurrency turned on). Otherwise, this element is not returned. </summary>
        public string CurrencyId { get; set; }
        /// <summary> The customer account's currency, is populated only if customer:job is in a different currency (for MultiCurrency turned on). Otherwise, this element is not returned. </summary>
        public string CurrencyName { get; set; }

        /// <summary> Credit amount in the home (USD) currency. </summary>
        public decimal CreditAmountInHomeCurrency { get; set; }

        /// <summary> Reference number on VendorCredit. </summary>
        public string RefNumber { get; set; }

        /// <summary> Memo associated with the Vendor Credit. </summary>
        public string Memo { get; set; }

        /// <summary>
        /// A plain bool, so a value that is never set reads as false.
        /// </summary>
        public bool IsTaxIncluded { get; set; }

        /// <summary> ListID of the sales tax code that is associated with the credit</summary>
        public string SalesTaxCodeId { get; set; }
        /// <summary> Name of the sales tax code that is associated with the credit</summary>
        public string SalesTaxCodeName { get; set; }

        /// <summary> The exchange rate if the foreign currency is used. </summary>
        public decimal ExchangeRate { get; set; }
        /// <summary>
        /// Stored as a string, not as System.Guid, so its format is not checked here.
        /// </summary>
        public string ExternalGUID { get; set; }

        /// <summary> expense line items </summary>
        public string ExpenseLines { get; set; }

        /// <summary> Item lines </summary>
        public string LineItems { get; set; }
    }

}
