/*
 * Describes one remote display log line: the ticket, item, guest and order-type ids, quantity,
 * name, price, time, instruction, customer name and phone, and flags for modifier, deleted, new
 * and web order.
 */
using System;

namespace LormeTia
{
    public class RemoteDisplayLogEntry
    {
        public int TicketId { get; set; }
        public bool isModifier { get; set; }
        /// <summary>
        /// This quantity is an int, unlike the double ItemQty in PrepPrinterOrderItem, so a
        /// fractional quantity cannot be stored here.
        /// </summary>
        public int ItemQty { get; set; }
        public string ItemName { get; set; }
        public double ItemPrice { get; set; }
        public DateTime Time { get; set; }
        public bool isDeleted { get; set; }
        public int LogId { get; set; }
        public int ItemId { get; set; }
        public int ItemTypeId { get; set; }
        public int GuestId { get; set; }
        public int OrderTypeId { get; set; }
        public string OrderInstruction { get; set; }
        public int TicketDetailsId { get; set; }
        public string CustomerName { get; set; }
        public string PhoneNumber { get; set; }
        public bool IsNew { get; set; }
        public bool IsWebOrder { get; set; }
        public int RemoteDisplayLogID { get; set; }
    }
}
