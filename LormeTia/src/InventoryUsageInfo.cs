/*
 * Records one inventory usage entry with change notification, tying an order and ticket detail to
 * an inventory item and menu item. It holds their quantities, cost, price, user and timestamp, and
 * none of these values is derived from the others.
 */
using System;
using System.Runtime.CompilerServices;
using PropertyChanged;
using System.ComponentModel.DataAnnotations;

namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    public class InventoryUsageInfo
    {
        public double Cost { get; set; }
        public int InventoryItemId { get; set; }
        public double InventoryItemQty { get; set; }
        public int InventoryUsageID { get; set; }
        public double ItemPrice { get; set; }
        public int ItemTypeId { get; set; }
        public string MenuItemNameText { get; set; }
        public double MenuItemQty { get; set; }
        public int TicketDetailsID { get; set; }
        public int OrderId { get; set; }
        public double QtyUsed { get; set; }
        /// <summary>
        /// Until assigned, TimeDateStamp holds DateTime.MinValue.
        /// </summary>
        public DateTime TimeDateStamp { get; set; }
        public int UserId { get; set; }
    }
}
