/*
 * Holds one non-inventory item record as settable auto-properties with no behaviour of its own. It
 * has two groups of pricing and account fields. One general group is Desc, Price, PricePercent and
 * Account. The other is split into sales fields (SalesDesc, SalesPrice, IncomeAccount) and
 * purchase fields (PurchaseDesc, PurchaseCost, ExpenseAccount). Nothing here decides which group
 * is filled or keeps them consistent.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class ItemNonInventory
    {
        public string Id { get; set; }
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        public string EditSequence { get; set; }
        public string Name { get; set; }
        public string FullName { get; set; }
        public string BarCode { get; set; }
        public bool IsActive { get; set; }
        public string ClassId { get; set; }
        public string ClassName { get; set; }
        public string ParentId { get; set; }
        public string ParentName { get; set; }
        /// <summary>
        /// Sublevel is an int that defaults to 0. It is not derived from ParentId here.
        /// </summary>
        public int Sublevel { get; set; }
        public string ManufacturerPartNumber { get; set; }
        public string UnitOfMeasureSetId { get; set; }
        public string UnitOfMeasureSetName { get; set; }
        public bool IsTaxIncluded { get; set; }
        public string SalesTaxCodeId { get; set; }
        public string SalesTaxCodeName { get; set; }
        public string Desc { get; set; }
        /// <summary>
        /// Price and PricePercent are independent decimals. Both default to 0 and neither is
        /// checked against the other.
        /// </summary>
        public decimal Price { get; set; }
        public decimal PricePercent { get; set; }
        public string AccountId { get; set; }
        public string AccountName { get; set; }
        public string SalesDesc { get; set; }
        public decimal SalesPrice { get; set; }
        public string IncomeAccountId { get; set; }
        public string IncomeAccountName { get; set; }
        public string PurchaseDesc { get; set; }
        public decimal PurchaseCost { get; set; }
        public string PurchaseTaxCodeId { get; set; }
        public string PurchaseTaxCodeName { get; set; }
        public string ExpenseAccountId { get; set; }
        public string ExpenseAccountName { get; set; }
        public string PrefVendorId { get; set; }
        public string PrefVendorName { get; set; }
        public string ExternalGUID { get; set; }
    }
}
