/*
 * Holds an order status change entry as plain auto-properties with no change notification. Each
 * new instance gets a fresh RowGuid, starts IsSynced at false and has its DateTime set at
 * creation.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using SettingsHelpers;

namespace LormeTia
{
    public class OrderStatusUpdate
    {
        public OrderStatusUpdate()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;


        }

        [Key]
     
        public int Id { get; set; }

        public int CallCenterTicketId { get; set; }


        public int PosOrderId { get; set; }

        public int OrderStatusId { get; set; }

        /// <summary>
        /// DateTime.Now gives local time, not UTC.
        /// </summary>
        public DateTime DateTime { get; set; } = DateTime.Now;

        
        public string StoreId { get; set; }

        public string Note { get; set; }

        public string UserName { get; set; }

        public string CustomerInfo { get; set; }

        public Guid RowGuid { get; set; }

        public bool? IsSynced { get; set; }

        /// <summary>
        /// OrderStatusText is not persisted.
        /// </summary>
        [NotMapped]
        public string OrderStatusText { get; set; }

        public string MerchantId { get; set; }

      
    }
}
