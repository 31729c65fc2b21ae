/*
 * Defines an order record keyed by a Guid, with customer, address, payment amounts, delivery state
 * and signature bytes that are stored, plus NotMapped header, button, index and card-info members
 * kept in memory only.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace MobileEntities.Models
{
    public class OrderSummary
    {
        /// <summary>
        /// Property initializers run before this body, so Items is set to a second empty list here;
        /// either way a new order starts with no items.
        /// </summary>
        public OrderSummary()
        {
            Items = new List<string>();
        }

        [Key]
        public Guid Id { get; set; }
        /// <summary>
        /// TimeStarted and DeliveryTime both default to DateTime.Now, local time, when the object
        /// is built, so an unset DeliveryTime holds roughly the creation time, not a delivery.
        /// </summary>
        public DateTime TimeStarted { get; set; } = DateTime.Now;
        public int PosOrderId { get; set; }

        public List<string> Items { get; set; } = new List<string>();
        public double Total { get; set; } = 0;
        public double BalanceDue { get; set; } = 0;
        public string TripId { get; set; } = string.Empty;
        public string CustomerName { get; set; } = string.Empty;
        public string Address { get; set; } = string.Empty;
        public string Address2 { get; set; } = string.Empty;
        public string Address3 { get; set; } = string.Empty;
        public string AddressNotes { get; set; } = string.Empty;
        public string CustomerNotes { get; set; } = string.Empty;
        public string Phone { get; set; } = string.Empty;
        public bool Delivered { get; set; } = false;
        public string Directions { get; set; } = string.Empty;
        public DateTime DeliveryTime { get; set; } = DateTime.Now;
        /// <summary>
        /// Starts as a zero-length array, not null.
        /// </summary>
        public byte[] Signature { get; set; } = new byte[0];

        [NotMapped]
        public string HeaderText { get; set; } = string.Empty;

        [NotMapped]
        public string HeaderColor { get; set; } = string.Empty;

        [NotMapped]
        public bool DeliveredButtonVisible { get; set; } = false;

        [NotMapped]
        public bool PaymentButtonVisible { get; set; } = false;

        [NotMapped]
        public int OrderIndex { get; set; } = 0;

        /// <summary>
        /// Unlike Trip, whose card info starts null, each order gets its own new
        /// CreditCardProcessingInfo instance.
        /// </summary>
        [NotMapped]
        public CreditCardProcessingInfo CreditCardProcessingInfo { get; set; } = new CreditCardProcessingInfo();

    }
}
