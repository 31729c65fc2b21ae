using PropertyChanged;

namespace LormeTia
{
    /// <summary>
    /// One line of the inventory count report; each figure is text that already carries its unit,
    /// such as "12.50 lb".
    /// </summary>
    [AddINotifyPropertyChangedInterface]
    public class InventoryCountReportData
    {
        public string ItemName { get; set; }
        public string InventoryUnit { get; set; }
        public string InitialQuantity { get; set; }
        public string Purchases { get; set; }
        public string Adjustments { get; set; }
        public string FinalInventory { get; set; }
    }
}
