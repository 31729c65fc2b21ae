using System;

namespace LormeTia.QuickBooksOdbc
{
    /// <summary>
    /// Plain record for one fixed asset item, with purchase, sale and depreciation values stored
    /// side by side.
    /// </summary>
    public class ItemFixedAsset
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

        // Classification
        public string ClassId { get; set; } // ClassRefListID
        public string ClassName { get; set; } // ClassRefFullName

        // Purchase information
        public string AcquiredAs { get; set; } // AcquiredAs
        public string PurchaseDesc { get; set; } // PurchaseDesc
        /// <summary>
        /// PurchaseDate, SalesDate and WarrantyExpDate are non-nullable, so an asset never sold
        /// shows DateTime.MinValue as its SalesDate.
        /// </summary>
        public DateTime PurchaseDate { get; set; } // PurchaseDate
        public decimal PurchaseCost { get; set; } // PurchaseCost
        public string VendorOrPayeeName { get; set; } // VendorOrPayeeName

        // Asset account
        public string AssetAccountId { get; set; } // AssetAccountRefListID
        public string AssetAccountName { get; set; } // AssetAccountRefFullName

        // Sales information
        public string SalesDesc { get; set; } // SalesDesc
        public DateTime SalesDate { get; set; } // SalesDate
        /// <summary>
        /// SalesPrice and SalesExpense read as zero when the asset is unsold.
        /// </summary>
        public decimal SalesPrice { get; set; } // SalesPrice
        public decimal SalesExpense { get; set; } // SalesExpense

        // Asset details
        public string AssetDesc { get; set; } // AssetDesc
        public string Location { get; set; } // Location
        public string PONumber { get; set; } // PONumber
        public string SerialNumber { get; set; } // SerialNumber
        public DateTime WarrantyExpDate { get; set; } // WarrantyExpDate
        public string Notes { get; set; } // Notes
        public string AssetNumber { get; set; } // AssetNumber

        // Depreciation information
        public decimal CostBasis { get; set; } // CostBasis
        public decimal YearEndAccumulatedDepreciation { get; set; } // YearEndAccumulatedDepreciation
        public decimal YearEndBookValue { get; set; } // YearEndBookValue

        public string ExternalGUID { get; set; }
    }
}
