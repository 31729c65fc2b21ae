using System;

namespace LormeTia.QuickBooksOdbc
{
    /// <summary>
    /// Plain record for one item group; its child items are held as a single string, not as
    /// records.
    /// </summary>
    public class ItemGroup
    {
        // Core identifiers
        public string Id { get; set; } // ListID
        public DateTime TimeCreated { get; set; } // TimeCreated
        public DateTime TimeModified { get; set; } // TimeModified
        public string EditSequence { get; set; } // EditSequence

        // Name and display
        public string Name { get; set; } // Name
        public string BarCode { get; set; } // BarCodeValue (API supports single barcode only)
        public bool IsActive { get; set; } // IsActive

        // Description
        public string ItemDesc { get; set; } // ItemDesc

        // Unit of measure set
        public string UnitOfMeasureSetId { get; set; } // UnitOfMeasureSetRefListID
        public string UnitOfMeasureSetName { get; set; } // UnitOfMeasureSetRefFullName

        // Display options
        public bool IsPrintItemsInGroup { get; set; } // IsPrintItemsInGroup

        // Special item type
        public string SpecialItemType { get; set; } // SpecialItemType
        public string ExternalGUID { get; set; }

        // Child items collection
        public string ItemLines { get; set; } // ItemLine collection (child records)
    }
}
