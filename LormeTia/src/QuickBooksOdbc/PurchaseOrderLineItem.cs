/*
 * Holds one purchase-order line as settable properties. It covers the item or item group,
 * description, quantity and unit, rate and amount, class, site location, customer, service date,
 * tax code and received/billed state.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class PurchaseOrderLineItem
    {
        public string Id { get; set; }
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        /// <summary>
        /// PurchaseOrderId is a plain string. The class does not check it against a
        /// PurchaseOrder.Id.
        /// </summary>
        public string PurchaseOrderId { get; set; }
        /// <summary>
        /// IsItemGroup sits beside both an ItemGroup pair and an Item pair. Nothing here requires
        /// only one pair to be filled.
        /// </summary>
        public bool IsItemGroup { get; set; }
        public string ItemGroupId { get; set; }
        public string ItemGroupName { get; set; }
        public string ItemId { get; set; }
        public string ItemName { get; set; }
        public string ManufacturerPartNumber { get; set; }
        public string Desc { get; set; }
        public decimal Quantity { get; set; }
        public string UnitOfMeasure { get; set; }
        public string OverrideUOMSetId { get; set; }
        public string OverrideUOMSetName { get; set; }
        public bool IsPrintItemsInGroup { get; set; }
        public decimal Rate { get; set; }
        public string ClassId { get; set; }
        public string ClassName { get; set; }
        /// <summary>
        /// Amount is not computed from Quantity and Rate. For example, Quantity 3 and Rate 2.50
        /// leave Amount at 0 until it is set.
        /// </summary>
        public decimal Amount { get; set; }
        public string InventorySiteLocationId { get; set; }
        public string InventorySiteLocationName { get; set; }
        public string CustomerId { get; set; }
        public string CustomerName { get; set; }
        public DateTime ServiceDate { get; set; }
        public string SalesTaxCodeId { get; set; }
        public string SalesTaxCodeName { get; set; }
        /// <summary>
        /// ReceivedQuantity and UnbilledQuantity are stored separately, and neither is derived from
        /// Quantity.
        /// </summary>
        public decimal ReceivedQuantity { get; set; }
        public decimal UnbilledQuantity { get; set; }
        public bool IsBilled { get; set; }
        public bool IsManuallyClosed { get; set; }
        public string Other1 { get; set; }
        public string Other2 { get; set; }
        public string LineItems { get; set; }
    }
}
