/*
 * Carries a bill line, inventory item and vendor together; any property left unset stays null.
 */
using LormeTia.QuickBooksOdbc;

namespace LormeTia.QuickBooksOdbc.DTO
{
    public class SaveInventoryReceivedDTO
    {
        public BillLineItem BillLineItem { get; set; }
        public ItemInventory ItemInventory { get; set; }
        public Vendor Vendor { get; set; }
    }
}
