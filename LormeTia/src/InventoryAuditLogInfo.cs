/*
 * Holds one inventory audit log entry: which item changed, by how much, in which table, through
 * which application and method, by which user and when. Item, category and user names are unmapped
 * and are only filled in memory for display.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class InventoryAuditLogInfo
    {
        [Key]
        public int Id { get; set; }
       
        public int InventoryItemId { get; set; }
        /// <summary>
        /// Stored as a double, so fractional quantities can be logged.
        /// </summary>
        public double Quantity { get; set; }
        public string TableName { get; set; }
        public string Application { get; set; }
        public string Method { get; set; }
        public int UserId { get; set; }
        public string Notes { get; set; }
        public DateTime TimeStamp { get; set; }
        public string StoreId { get; set; }
        public bool IsSynced { get; set; }
        public Guid RowGuid { get; set; }

        //These are local
        [NotMapped]
        public string ItemName { get; set; }
        [NotMapped]
        public string CategoryName { get; set; }
        [NotMapped]
        public string UserName { get; set; }
    }
}
