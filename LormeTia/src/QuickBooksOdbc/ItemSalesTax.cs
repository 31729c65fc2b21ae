/*
 * Holds one sales-tax item record: name, description, class, a TaxRate, the tax vendor and a
 * return-line reference. Each reference is an Id/Name string pair.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class ItemSalesTax
    {
        public string Id { get; set; }
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        public string EditSequence { get; set; }
        public string Name { get; set; }
        public string BarCode { get; set; }
        public bool IsActive { get; set; }
        public string ClassId { get; set; }
        public string ClassName { get; set; }
        public string ItemDesc { get; set; }
        /// <summary>
        /// TaxRate is a bare decimal. This class does not fix whether it is a fraction or a
        /// percent, or what range it may take.
        /// </summary>
        public decimal TaxRate { get; set; }
        public string TaxVendorId { get; set; }
        public string TaxVendorName { get; set; }
        public string SalesTaxReturnLineId { get; set; }
        public string SalesTaxReturnLineName { get; set; }
        public string ExternalGUID { get; set; }
    }
}
