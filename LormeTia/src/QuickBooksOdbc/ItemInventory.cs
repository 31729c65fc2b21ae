using System;

namespace LormeTia.QuickBooksOdbc
{
    /// <summary>
    /// Plain record for one inventory item, with sale, purchase, stock and cost values.
    /// </summary>
    public class ItemInventory
    {
        // Core identifiers
        public string Id { get; set; } // ListID
        public DateTime TimeCreated { get; set; } // TimeCreated
        public DateTime TimeModified { get; set; } // TimeModified
        public string EditSequence { get; set; } // EditSequence

        // Name and display
        public string Name { get; set; } // Name
        public string FullName { get; set; } // FullName
        public string BarCode { get; set; } // BarCodeValue (API supports single barcode only)
        public bool IsActive { get; set; } // IsActive

        // Classification
        public string ClassId { get; set; } // ClassRefListID
        public string ClassName { get; set; } // ClassRefFullName

        // Parent/Child relationship
        public string ParentId { get; set; } // ParentRefListID
        public string ParentName { get; set; } // ParentRefFullName
        public int Sublevel { get; set; } // Sublevel

        // Item details
        public string ManufacturerPartNumber { get; set; } // ManufacturerPartNumber
        public string UnitOfMeasureSetId { get; set; } // UnitOfMeasureSetRefListID
        public string UnitOfMeasureSetName { get; set; } // UnitOfMeasureSetRefFullName
        /// <summary>
        /// IsTaxIncluded defaults to false, so an unset value reads as excluding tax.
        /// </summary>
        public bool IsTaxIncluded { get; set; } // IsTaxIncluded

        // Tax Code
        public string SalesTaxCodeId { get; set; } // SalesTaxCodeRefListID
        public string SalesTaxCodeName { get; set; } // SalesTaxCodeRefFullName

        // Sales information
        public string SalesDesc { get; set; } // SalesDesc
        public decimal SalesPrice { get; set; } // SalesPrice
        public string IncomeAccountId { get; set; } // IncomeAccountRefListID
        public string IncomeAccountName { get; set; } // IncomeAccountRefFullName

        // Purchase information
        public string PurchaseDesc { get; set; } // PurchaseDesc
        public decimal PurchaseCost { get; set; } // PurchaseCost
        public string PurchaseTaxCodeId { get; set; } // PurchaseTaxCodeRefListID
        public string PurchaseTaxCodeName { get; set; } // PurchaseTaxCodeRefFullName
        public string COGSAccountId { get; set; } // COGSAccountRefListID
        public string COGSAccountName { get; set; } // COGSAccountRefFullName
        public string PrefVendorId { get; set; } // PrefVendorRefListID
        public string PrefVendorName { get; set; } // PrefVendorRefFullName

        // Asset tracking
        public string AssetAccountId { get; set; } // AssetAccountRefListID
        public string AssetAccountName { get; set; } // AssetAccountRefFullName
        /// <summary>
        /// ReorderPoint and Max are decimals that read as zero when unset; no check keeps
        /// ReorderPoint at or below Max.
        /// </summary>
        public decimal ReorderPoint { get; set; } // ReorderPoint
        public decimal Max { get; set; } // Max

        // Inventory tracking
        public decimal QuantityOnHand { get; set; } // QuantityOnHand
        public decimal TotalValue { get; set; } // TotalValue
        /// <summary>
        /// InventoryDate is non-nullable, so a missing date reads as DateTime.MinValue.
        /// </summary>
        public DateTime InventoryDate { get; set; } // InventoryDate
        public decimal AverageCost { get; set; } // AverageCost
        /// <summary>
        /// QuantityOnOrder and QuantityOnSalesOrder are stored apart from QuantityOnHand and never
        /// combined here.
        /// </summary>
        public decimal QuantityOnOrder { get; set; } // QuantityOnOrder
        public decimal QuantityOnSalesOrder { get; set; } // QuantityOnSalesOrder

        public string ExternalGUID { get; set; }
    }
}
