/*
 * Holds one assembly-item record as public auto-properties with no constructor, logic or
 * validation, so callers can set any field in any order. Each related record appears as a pair of
 * strings, an Id and a Name, and nothing ties the two together. A new instance has null strings,
 * false flags, zero decimals and DateTime.MinValue dates.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class ItemInventoryAssembly
    {
        /// <summary>
        /// Id is a plain string. Its format and uniqueness are not checked here.
        /// </summary>
        public string Id { get; set; }

        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        /// <summary>
        /// EditSequence is kept as an opaque string. The class does not parse or compare it.
        /// </summary>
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
        public string ManufacturerPartNumber { get; set; }
        public string UnitOfMeasureSetId { get; set; }
        public string UnitOfMeasureSetName { get; set; }
        public bool IsTaxIncluded { get; set; }
        public string SalesTaxCodeId { get; set; }
        public string SalesTaxCodeName { get; set; }
        public string SalesDesc { get; set; }
        public decimal SalesPrice { get; set; }
        public string IncomeAccountId { get; set; }
        public string IncomeAccountName { get; set; }
        public string PurchaseDesc { get; set; }
        public decimal PurchaseCost { get; set; }
        public string PurchaseTaxCodeId { get; set; }
        public string PurchaseTaxCodeName { get; set; }
        public string COGSAccountId { get; set; }
        public string COGSAccountName { get; set; }
        public string PrefVendorId { get; set; }
        public string PrefVendorName { get; set; }
        public string AssetAccountId { get; set; }
        public string AssetAccountName { get; set; }
        /// <summary>
        /// BuildPoint, Max and the quantity fields are decimals, so an unset value reads as 0, the
        /// same as a stored zero.
        /// </summary>
        public decimal BuildPoint { get; set; }
        public decimal Max { get; set; }
        public decimal QuantityOnHand { get; set; }
        public decimal TotalValue { get; set; }
        public DateTime InventoryDate { get; set; }
        public decimal AverageCost { get; set; }
        public decimal QuantityOnOrder { get; set; }
        public decimal QuantityOnSalesOrder { get; set; }
        public string ExternalGUID { get; set; }
        /// <summary>
        /// ItemLines holds the component lines as one string, not a collection. This class does not
        /// split or parse it.
        /// </summary>
        public string ItemLines { get; set; }
    }
}
