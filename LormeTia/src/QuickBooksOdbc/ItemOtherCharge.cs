/*
 * Holds one other-charge item record as plain get/set properties. Its fields match the
 * non-inventory item's, except that it has no ManufacturerPartNumber or unit-of-measure set and
 * adds SpecialItemType. References are Id/Name string pairs, and nothing is validated or computed.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class ItemOtherCharge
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
        public int Sublevel { get; set; }
        public bool IsTaxIncluded { get; set; }
        public string SalesTaxCodeId { get; set; }
        public string SalesTaxCodeName { get; set; }
        public string Desc { get; set; }
        public decimal Price { get; set; }
        /// <summary>
        /// PricePercent sits beside Price, and no rule here says which one applies.
        /// </summary>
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
        /// <summary>
        /// SpecialItemType is free text. No enum or allowed-value check limits it.
        /// </summary>
        public string SpecialItemType { get; set; }
        public string ExternalGUID { get; set; }
    }
}
