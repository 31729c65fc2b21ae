/*
 * Holds one item's inventory total for one end-of-day record, along with the store, merchant, sync
 * flag and RowGuid.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class InventoryDailyTotal
    {
        [Key]
        public int Id { get; set; }

        public int InventoryItemId { get; set; }
        public double Total { get; set; }
        public int EndOfDayId { get; set; }
        public DateTime TimeDateStamp { get; set; }
        public string StoreId { get; set; }
        public bool IsSynced { get; set; }
        public string MerchantId { get; set; }
        public Guid RowGuid { get; set; }

        //local/computed **NotMapped
        [NotMapped]
        public int DayNumber { get; set; }       
    }
}
