/*
 * Holds one sales-tax group record with a name, description and active flag. Its member items are
 * kept as a single LineItems string, not a collection.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class ItemSalesTaxGroup
    {
        public string Id { get; set; }
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        public string EditSequence { get; set; }
        public string Name { get; set; }
        public string BarCode { get; set; }
        public bool IsActive { get; set; }
        public string ItemDesc { get; set; }
        public string ExternalGUID { get; set; }
        public string LineItems { get; set; }
    }
}
