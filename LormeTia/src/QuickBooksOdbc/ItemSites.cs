/*
 * Holds one per-site stock record for an item: which item, which site and site location, and
 * quantity figures for that site. It has two item reference pairs, one for an assembly and one for
 * an inventory item. Nothing here requires exactly one of them to be filled.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class ItemSites
    {
        public string Id { get; set; }
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        public string EditSequence { get; set; }
        public string ItemInventoryAssemblyId { get; set; }
        public string ItemInventoryAssemblyName { get; set; }
        public string ItemInventoryId { get; set; }
        public string ItemInventoryName { get; set; }
        public string InventorySiteId { get; set; }
        public string InventorySiteName { get; set; }
        public string InventorySiteLocationId { get; set; }
        public string InventorySiteLocationName { get; set; }
        public decimal ReorderLevel { get; set; }
        /// <summary>
        /// The quantity fields are stored figures, not computed from one another, and all default
        /// to 0.
        /// </summary>
        public decimal QuantityOnHand { get; set; }
        public decimal QuantityOnPurchaseOrders { get; set; }
        public decimal QuantityOnSalesOrders { get; set; }
        public decimal QuantityToBeBuiltByPendingBuildTxns { get; set; }
        public decimal QuantityRequiredByPendingBuildTxns { get; set; }
        public decimal QuantityOnPendingTransfers { get; set; }
        public decimal AssemblyBuildPoint { get; set; }
    }
}
