/*
 * Data holder for one inventory item: aisle, category, id, name and unit abbreviation, a quantity
 * estimate and reorder level as doubles, and three separate SKU strings for unit, pack and case.
 */
namespace LormeTia
{
    public class InventoryPhysicalCountReportInfo
    {
        public string AisleName { get; set; }
        public string InventoryCategory { get; set; }
        public int InventoryId { get; set; }
        public string ItemName { get; set; }
        public string InventoryUnitAbbreviation { get; set; }
        public double CurrentQuantityEstimate { get; set; }
        public string UnitSKU { get; set; }
        public string PackSKU { get; set; }
        public string CaseSKU { get; set; }
        public double ReorderLevel  { get; set; }
    }
}
