/*
 * Holds one subtotal item record: name, description, active flag, SpecialItemType text and an
 * external GUID string. The class has no logic.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class ItemSubtotal
    {
        public string Id { get; set; }
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        public string EditSequence { get; set; }
        public string Name { get; set; }
        public string BarCode { get; set; }
        public bool IsActive { get; set; }
        public string ItemDesc { get; set; }
        public string SpecialItemType { get; set; }
        public string ExternalGUID { get; set; }
    }
}
