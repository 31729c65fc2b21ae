using System;

namespace LormeTia.QuickBooksOdbc
{
    /// <summary>
    /// Plain record for one invoice line; it links to its invoice through InvoiceId.
    /// </summary>
    public class InvoiceLineItem
    {
        // Core identifiers
        public string Id { get; set; } // ID
        public DateTime TimeCreated { get; set; } // TimeCreated
        public DateTime TimeModified { get; set; } // TimeModified

        // Invoice reference
        public string InvoiceId { get; set; } // InvoiceTxnLineID

        // Item group flag
        public bool IsItemGroup { get; set; } // IsItemGroup

        // Item group reference (if this line is part of a group)
        public string ItemGroupId { get; set; } // ItemGroupRefListID
        public string ItemGroupName { get; set; } // ItemGroupRefFullName

        // Item information
        public string ItemId { get; set; } // ItemRefListID
        public string ItemName { get; set; } // ItemRefFullName
        public string Desc { get; set; } // Desc

        // Quantity and unit of measure
        public decimal Quantity { get; set; } // Quantity
        public string UnitOfMeasure { get; set; } // UnitOfMeasure
        public string OverrideUOMSetId { get; set; } // OverrideUOMSetRefListID
        public string OverrideUOMSetName { get; set; } // OverrideUOMSetRefFullName

        // Display options
        public bool IsPrintItemsInGroup { get; set; } // IsPrintItemsInGroup

        // Pricing
        public decimal Rate { get; set; } // Rate
        public decimal RatePercent { get; set; } // RatePercent

        // Classification
        public string ClassId { get; set; } // ClassRefListID
        public string ClassName { get; set; } // ClassRefFullName

        // Amount
        public decimal Amount { get; set; } // Amount

        // Inventory site information (optional)
        public string InventorySiteId { get; set; } // InventorySiteRefListID
        public string InventorySiteName { get; set; } // InventorySiteRefFullName
        public string InventorySiteLocationId { get; set; } // InventorySiteLocationRefListID
        public string InventorySiteLocationName { get; set; } // InventorySiteLocationRefFullName

        // Serial/Lot tracking
        public string SerialNumber { get; set; } // SerialNumber
        public string LotNumber { get; set; } // LotNumber
        /// <summary>
        /// ExpirationDateForSerialLotNumber is a string, not a DateTime, so it stays null when
        /// absent and is never parsed here.
        /// </summary>
        public string ExpirationDateForSerialLotNumber { get; set; } // ExpirationDateForSerialLotNumber

        // Service date
        public DateTime ServiceDate { get; set; } // ServiceDate

        // Tax Code
        public string SalesTaxCodeId { get; set; } // SalesTaxCodeRefListID
        public string SalesTaxCodeName { get; set; } // SalesTaxCodeRefFullName

        // Other fields
        public string Other1 { get; set; } // Other1
        public string Other2 { get; set; } // Other2
        /// <summary>
        /// LineItems is one string with no counterpart in the source comments.
        /// </summary>
        public string LineItems { get; set; }

    }
}
