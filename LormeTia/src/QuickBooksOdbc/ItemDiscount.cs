using System;

namespace LormeTia.QuickBooksOdbc
{
    /// <summary>
    /// Plain record for one discount item; Name, FullName and ParentId describe where it sits in
    /// the item tree.
    /// </summary>
    public class ItemDiscount
    {
        // Core identifiers
        public string Id { get; set; } // ListID
        public DateTime TimeCreated { get; set; } // TimeCreated
        public DateTime TimeModified { get; set; } // TimeModified
        public string EditSequence { get; set; } // EditSequence

        // Name and display
        public string Name { get; set; } // Name
        public string FullName { get; set; } // FullName
        /// <summary>
        /// Only one barcode is stored per item.
        /// </summary>
        public string BarCode { get; set; } // BarCodeValue (API supports single barcode only)
        public bool IsActive { get; set; } // IsActive

        // Classification
        public string ClassId { get; set; } // ClassRefListID
        public string ClassName { get; set; } // ClassRefFullName

        // Parent/Child relationship
        public string ParentId { get; set; } // ParentRefListID
        public string ParentName { get; set; } // ParentRefFullName
        /// <summary>
        /// Sublevel is an int that defaults to zero; this class never checks it against ParentId.
        /// </summary>
        public int Sublevel { get; set; } // Sublevel

        // Description
        public string ItemDesc { get; set; } // ItemDesc

        // Tax Code
        public string SalesTaxCodeId { get; set; } // SalesTaxCodeRefListID
        public string SalesTaxCodeName { get; set; } // SalesTaxCodeRefFullName

        // Discount rate
        public decimal DiscountRate { get; set; } // DiscountRate
        public decimal DiscountRatePercent { get; set; } // DiscountRatePercent

        // Account
        public string AccountId { get; set; } // AccountRefListID
        public string AccountName { get; set; } // AccountRefFullName

        public string ExternalGUID { get; set; }

    }
}
