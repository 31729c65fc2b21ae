using System;

namespace LormeTia.QuickBooksOdbc
{
    /// <summary>
    /// Plain record for one estimate line; it links to its estimate through EstimateId.
    /// </summary>
    public class EstimateLineItem
    {
        // Core identifiers
        public string Id { get; set; } // ID
        public DateTime TimeCreated { get; set; } // TimeCreated
        public DateTime TimeModified { get; set; } // TimeModified

        // Estimate reference
        public string EstimateId { get; set; } // EstimateTxnLineID

        // Item information
        public string ItemId { get; set; } // ItemRefListID
        public string ItemName { get; set; } // ItemRefFullName
        public string Desc { get; set; } // Desc

        // Quantity and unit of measure
        public decimal Quantity { get; set; } // Quantity
        public string UnitOfMeasure { get; set; } // UnitOfMeasure
        public string OverrideUOMSetId { get; set; } // OverrideUOMSetRefListID
        public string OverrideUOMSetName { get; set; } // OverrideUOMSetRefFullName

        // Pricing
        public decimal Rate { get; set; } // Rate
        /// <summary>
        /// RatePercent sits beside Rate; both default to zero, so zero cannot tell an unset value
        /// from a real zero.
        /// </summary>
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

        // Markup (for item groups and other items)
        public decimal MarkupRate { get; set; } // MarkupRate
        public decimal MarkupRatePercent { get; set; } // MarkupRatePercent

        // Service date
        public DateTime ServiceDate { get; set; } // ServiceDate

        // Tax Code
        public string SalesTaxCodeId { get; set; } // SalesTaxCodeRefListID
        public string SalesTaxCodeName { get; set; } // SalesTaxCodeRefFullName

        // Other fields
        public string Other1 { get; set; } // Other1
        public string Other2 { get; set; } // Other2
    }
}
