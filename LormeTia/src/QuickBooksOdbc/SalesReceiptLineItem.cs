using System;

namespace LormeTia.QuickBooksOdbc
{
    /// <summary>
    /// One line of a sales receipt. It mirrors SalesOrderLineItem but has SalesReceiptId and
    /// ServiceDate, and lacks PriceLevelId, PriceLevelName, Invoiced and IsManuallyClosed.
    /// </summary>
    public class SalesReceiptLineItem
    {
        /// <summary>
        /// Identifier of this line itself; SalesReceiptId points to the receipt that holds it.
        /// </summary>
        public string Id { get; set; }
        /// <summary>
        /// These timestamps and ServiceDate are non-nullable DateTime, so a missing value shows up
        /// as DateTime.MinValue, not null.
        /// </summary>
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }

        /// <summary>
        /// Sales receipt transaction to which the line item links
        /// </summary>
        public string SalesReceiptId { get; set; }

        /// <summary>
        /// Is it an item group?
        /// </summary>
        public bool IsItemGroup { get; set; }
        /// <summary>
        /// ListID of item group to which the line item links
        /// </summary>
        public string ItemGroupId { get; set; }
        /// <summary>
        /// Name of item group
        /// </summary>
        public string ItemGroupName { get; set; }

        /// <summary>
        /// ListID of item to which the line item links
        /// </summary>
        public string ItemId { get; set; }
        /// <summary>
        /// Name of item
        /// </summary>
        public string ItemName { get; set; }

        /// <summary>
        /// Description of line item data
        /// </summary>
        public string Desc { get; set; }
        /// <summary>
        /// Number of items.
        /// The is multiplied by the tax group's tax rate to determine the tax amount for the tax component item      
        /// </summary>
        public decimal Quantity { get; set; }
        /// <summary>
        /// Unit of measure
        /// </summary>
        public string UnitOfMeasure { get; set; }

	    /// <summary>
        /// Override the unit of measure
        /// </summary>
        public string OverrideUOMSetId { get; set; }

        /// <summary>
        /// Override the unit of measure
        /// </summary>
        public string OverrideUOMSetName { get; set; }
        
        /// <summary>
        /// if assemblyItem or itemGroup then print items in group setting
        /// </summary>
        public bool IsPrintItemsInGroup { get; set; }

        /// <summary>
        /// Rate or cost of item that does not inherit from ItemGroup or Assembly
        /// </summary>
        public decimal Rate { get; set; }
        /// <summary>
        /// for Group and Assembly items only - Determines the rate based on the percentage of the total amount for the price level
        /// </summary>
        public decimal RatePercent { get; set; }

        /// <summary>
        /// If company is using this feature, the ListID of the class to which the line item links
        /// This type is currently duplicated due to a bug in Intuit's SDK
        /// </summary>
        public string ClassId { get; set; }
        /// <summary>
        /// Name of class
        /// </summary>
        public string ClassName { get; set; }

        /// <summary>
        /// Amount of line item data
        /// </summary>
        public decimal Amount { get; set; }

        /// <summary>
        /// This field is only applicable for inventory sites. ListID of the inventory site associated with the inventory assembly items
        /// If InventorySiteRef is not specified, the default inventory site is used
        /// </summary>
        public string InventorySiteId { get; set; }
        /// <summary>
        /// Name of inventory site
        /// </summary>
        public string InventorySiteName { get; set; }

        /// <summary>
        /// This field is only applicable for inventory site locations. ListID of the inventory site location associated with the item
        /// </summary>
        public string InventorySiteLocationId { get; set; }
        /// <summary>
        /// Name of inventory site location
        /// </summary>
        public string InventorySiteLocationName { get; set; }

        /// <summary>
        /// Serial number associated with the line item. Only used with serialized items.
        /// </summary>
        public string SerialNumber { get; set; }

        /// <summary>
        /// Lot number associated with the line item
        /// </summary>
        public string LotNumber { get; set; }

        /// <summary>
        /// If the item is Serial or Lot Number enabled, or both, this is the Expiration Date associated with the Serial or Lot number
        /// </summary>
        public string ExpirationDateForSerialLotNumber { get; set; }

        /// <summary>
        /// The date that the service is rendered
        /// </summary>
        public DateTime ServiceDate { get; set; }

        /// <summary>
        /// for Non-taxable items only - ListID of the sales tax this line item is linked to. It will be used to calculate the tax for the sales tax item
        /// If it is populated with a sales tax item, it will reduce the tax amount if it is a tax deduction (the item is deductible and has a deduction rate of more than 0)
        /// If it is populated with a sales tax group, it will be disregarded.
        /// </summary>
        public string SalesTaxCodeId { get; set; }
        /// <summary>
        /// Name of sales tax code
        /// </summary>
        public string SalesTaxCodeName { get; set; }
        
        /// <summary>
        /// For query and modify this field is populated if you specify includeRetElement in the request. For add and ,including this element.
        /// </summary>
        public string Other1 { get; set; }
        /// <summary>
        /// For query and modify this field is populated if you specify includeRetElement in the request. For add and ,including this element.
        /// </summary>
        public string Other2 { get; set; }

        /// <summary>
        /// Nested line data is kept as one string and has to be parsed by whatever reads it.
        /// </summary>
        public string LineItems { get; set; }
    }
}
