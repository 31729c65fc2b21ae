/*
 * Holds bill headers, bill line items and credit memo line items as plain property bags with no
 * behaviour of their own, so whatever fills or reads them decides what the values mean. Related
 * records appear as paired id and name strings, and nothing here checks that an id and its name
 * agree. Only BillLineItem has properties marked NotMapped, which Entity Framework style mapping
 * leaves out of the table mapping.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia.QuickBooksOdbc
{
    /// <summary>
    /// Every DateTime here is non-nullable, so an unset value reads as DateTime.MinValue rather
    /// than null, and every decimal unset reads as 0.
    /// </summary>
    public class Bill
	{
		public string Id { get; set; }
		public DateTime TimeCreated { get; set; }
		public DateTime TimeModified { get; set; }
		public string EditSequence { get; set; }
		public int TxnNumber { get; set; }
		public string VendorId { get; set; }
		public string VendorName { get; set; }
		public string VendorAddr1 { get; set; }
		public string VendorAddr2 { get; set; }
		public string VendorAddr3 { get; set; }
		public string VendorAddr4 { get; set; }
		public string VendorAddr5 { get; set; }
		public string VendorCity { get; set; }
		public string VendorState { get; set; }
		public string VendorPostalCode { get; set; }
		public string VendorCountry { get; set; }
		public string VendorAddrNote { get; set; }
		public string APAccountId { get; set; }
		public string APAccountName { get; set; }
		public DateTime TxnDate { get; set; }
		public DateTime DueDate { get; set; }
		public decimal AmountDue { get; set; }
		public string CurrencyId { get; set; }
		public string CurrencyName { get; set; }
		public string RefNumber { get; set; }
		public string TermsId { get; set; }
		public string TermsName { get; set; }
		/// <summary>
		/// AmountDue, AmountDueInHomeCurrency and ExchangeRate are independent settable values;
		/// nothing in this class derives one from the others, so changing one leaves the others as
		/// they were.
		/// </summary>
		public decimal AmountDueInHomeCurrency { get; set; }
		public string Memo { get; set; }
		public bool IsTaxIncluded { get; set; }
		public string SalesTaxCodeId { get; set; }
		public string SalesTaxCodeName { get; set; }
		public bool IsPaid { get; set; }
		public decimal ExchangeRate { get; set; }
		public string ExternalGUID { get; set; }
		/// <summary>
		/// LinkedTxn, ExpenseLines and LineItems are single strings, not collections; this class
		/// does not parse them, so any structure inside them is up to whoever writes and reads
		/// them.
		/// </summary>
		public string LinkedTxn { get; set; }
		public string ExpenseLines { get; set; }
        public string LineItems { get; set; }

	}

    public class BillLineItem
	{
		public string Id { get; set; }
		public DateTime TimeCreated { get; set; }
		public DateTime TimeModified { get; set; }
		/// <summary>
		/// The owning bill's id is a plain string; nothing here requires it to match the Id of an
		/// existing Bill.
		/// </summary>
		public string BillId { get; set; }
		public bool IsItemGroup { get; set; }
		public string ItemGroupId { get; set; }
		public string ItemGroupName { get; set; }
		public string ItemId { get; set; }
		public string ItemName { get; set; }
		public string InventorySiteId { get; set; }
		public string InventorySiteName { get; set; }
		public string InventorySiteLocationId { get; set; }
		public string InventorySiteLocationName { get; set; }
		public string SerialNumber { get; set; }
		public string LotNumber { get; set; }
		/// <summary>
		/// Unlike the DateTime fields, this date is kept as a string, so no date format is enforced
		/// here.
		/// </summary>
		public string ExpirationDateForSerialLotNumber { get; set; }
		public string Desc { get; set; }
		public decimal Quantity { get; set; }
		public string UnitOfMeasure { get; set; }
		public string OverrideUOMSetId { get; set; }
		public string OverrideUOMSetName { get; set; }
		public decimal Cost { get; set; }
		public decimal Amount { get; set; }
		public string CustomerId { get; set; }
		public string CustomerName { get; set; }
		public string ClassId { get; set; }
		public string ClassName { get; set; }
		public string SalesTaxCodeId { get; set; }
		public string SalesTaxCodeName { get; set; }
		public string BillableStatus { get; set; }
		public string SalesRepId { get; set; }
		public string SalesRepName { get; set; }
        public string LineItems { get; set; }

        #region NOT MAPPED PROPERTIES USED FOR ON SCREEN DISPLAY
        /// <summary>
        /// These four are marked NotMapped, so mapping skips them and they stay at their defaults
        /// (false and null) after loading until code sets them; VendorId and VendorName repeat Bill
        /// fields rather than line item fields.
        /// </summary>
        [NotMapped]
        public bool IsTransferred { get; set; }
        [NotMapped]
        public string IsTransferredText { get; set; }
        [NotMapped]
        public string VendorId { get; set; }
        [NotMapped]
        public string VendorName { get; set; }
        #endregion
    }

    public class CreditMemoLineItem
	{
		public string Id { get; set; }
		public DateTime TimeCreated { get; set; }
		public DateTime TimeModified { get; set; }
		public string CreditMemoId { get; set; }
		public string ItemId { get; set; }
		public string ItemName { get; set; }
		public string Desc { get; set; }
		public decimal Quantity { get; set; }
		public string UnitOfMeasure { get; set; }
		public string OverrideUOMSetId { get; set; }
		public string OverrideUOMSetName { get; set; }
		public decimal Rate { get; set; }
		public decimal RatePercent { get; set; }
		public string ClassId { get; set; }
		public string ClassName { get; set; }
		public decimal Amount { get; set; }
		public string InventorySiteId { get; set; }
		public string InventorySiteName { get; set; }
		public string InventorySiteLocationId { get; set; }
		public string InventorySiteLocationName { get; set; }
		public string SerialNumber { get; set; }
		public string LotNumber { get; set; }
		/// <summary>
		/// ServiceDate is a non-nullable DateTime, so a line with no service date shows
		/// DateTime.MinValue; Rate and RatePercent are separate decimals, and nothing here chooses
		/// between them.
		/// </summary>
		public DateTime ServiceDate { get; set; }
		public string SalesTaxCodeId { get; set; }
		public string SalesTaxCodeName { get; set; }
		public string Other1 { get; set; }
		public string Other2 { get; set; }
	}
}
