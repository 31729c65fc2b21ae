/*
 * Defines one inventory adjustment record for data-annotation mapping. The mapped properties hold
 * the item, quantity, cost, reason, user, time and store. The NotMapped strings carry display text
 * that is never stored.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace LormeTia
{
    public class InventoryAdjustLogInfo
    {
        /// <summary>
        /// Each new instance gets a fresh RowGuid and starts with IsSynced false; public setters
        /// let loaded data overwrite both.
        /// </summary>
        public InventoryAdjustLogInfo()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false; 
        }
        /// <summary>
        /// Id is marked explicitly as the key.
        /// </summary>
        [System.ComponentModel.DataAnnotations.Key]
        public int Id { get; set; }
        public int? InventoryItemId { get; set; }
        public double? Quantity { get; set; }
        public double? Cost { get; set; }
        public int? InventoryAdjustReasonId { get; set; }
        public int? UserId { get; set; }
        public DateTime? TimeStamp { get; set; }
        public string StoreId { get; set; }

        public bool? IsSynced { get; set; }
        public Guid RowGuid { get; set; }
        //not saving on db

        [NotMapped]
        public string ItemName { get; set; }
        [NotMapped]
        public string UnitName { get; set; }
        [NotMapped]
        public string CategoryName { get; set; }
        [NotMapped]
        public string UserName { get; set; }
        [NotMapped]
        public string QuantityDescription { get; set; }
        [NotMapped]
        public string Reason { get; set; }


    }
}
