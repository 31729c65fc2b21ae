/*
 * Defines a stored payment record keyed by a Guid; nothing has a default, so its strings and
 * Signature start null and DateStamp starts at DateTime.MinValue.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace MobileEntities.Models
{
    public class Transaction 
    {
        [Key]
        public Guid Id { get; set; }
        public int TransactionTypeId { get; set; }
        public double Amount { get; set; }
        public DateTime DateStamp { get; set; }
        public string DeviceId { get; set; }
        public string OrderId { get; set; }
        public string XmlResponse { get; set; }
        public string StoreId { get; set; }
        public string Description { get; set; }
        public byte[] Signature { get; set; }
    }
}
