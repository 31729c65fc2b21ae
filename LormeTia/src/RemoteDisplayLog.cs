/*
 * Maps one row of the RemoteDisplayLog table, holding the ticket, item, price, quantity, customer
 * and timing data for one line sent to a remote display. Every column except the key is nullable.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the RemoteDisplayLog table.
    /// </summary>
    [Table("RemoteDisplayLog")]
    public class RemoteDisplayLog : INotifyPropertyChanged
    {
        [Key]
        public int RemoteDisplayLogId { get; set; }
        public int? RemoteDisplayId { get; set; }
        public int? TicketId { get; set; }
        /// <summary>
        /// Entity Framework uses property names as column names by default, so these lowercase
        /// names map to columns spelled the same way.
        /// </summary>
        public bool? isOptional { get; set; }
        public int? Quantity { get; set; }
        /// <summary>
        /// ItemName, OrderInstruction, CustomerName and PhoneNumber are each limited to 20
        /// characters by StringLength. Longer values fail validation rather than being cut short.
        /// </summary>
        [StringLength(20)]
        public string ItemName { get; set; }
        public double? Price { get; set; }
        public bool? isBumped { get; set; }
        public bool? isDeleted { get; set; }
        public int? ItemId { get; set; }
        public int? ItemTypeId { get; set; }
        /// <summary>
        /// SendDateTime and BumpedDateTime are separate nullable stamps, so a row can carry one
        /// without the other.
        /// </summary>
        public DateTime? SendDateTime { get; set; }
        public int? GuestId { get; set; }
        public int? OrderTypeId { get; set; }
        public int? TicketDetailsId { get; set; }
        public DateTime? BumpedDateTime { get; set; }
        [StringLength(20)]
        public string OrderInstruction { get; set; }
        [StringLength(20)]
        public string CustomerName { get; set; }
        [StringLength(20)]
        public string PhoneNumber { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
